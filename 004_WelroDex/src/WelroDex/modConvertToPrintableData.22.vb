' Turns hours-roster data into print sections. AddRosterSection fills a clHoursRoster from a
' roster and adds a titled section to pPrintData, with an optional notes row, a day-name row and a
' date row. It then passes one staff row to AddStaffRow or BuildRosterRows, may add a per-day
' staff-count row, and sets column styles. GetSplitCellDetail and GetShiftDetailString together
' turn one split of one day into a cell: the first picks colours from settings and the second
' builds the text. Both read two hours rosters with the same row, day and split indices, so those
' indices must be valid in both. Settings come from the shared _comodFiles and _comodMain objects
' throughout.
Namespace WelroDex
Partial Public Module modConvertToPrintableData


   ''' <summary>
   ''' Builds the cell for split lSplitIndex of day lColIndex in row lRowIndex. Colours are looked
   ''' up from lHoursRosterWithDepts according to the compact-printing colour option, and the text
   ''' comes from GetShiftDetailString.
   ''' </summary>
   Private Function GetSplitCellDetail(ByVal lHoursRoster As clHoursRoster, ByVal lHoursRosterWithDepts As clHoursRoster, ByVal lBreakPrinting As enmBreakPrinting, ByVal lRowIndex As Integer, ByVal lColIndex As Integer, ByVal lSplitIndex As Integer) As clPrintData.CellDetail
      Dim lRow As New clPrintData.CellDetail
      ' These starting colours are what the cell keeps when no case below replaces them, for
      ' example ROLE_COLOUR with an empty role type, or QUALIFICATION_COLOUR on a day with no
      ' qualifications.
      Dim lBackcolor As Color = DefaultTextColour()
      Dim lForecolor As Color = DefaultBackColour()
      Dim lText As String
      ' Any option value other than the three cases below leaves the starting colours unchanged.
      Select Case _comodFiles.LocOpts.Roster.CompactPrintingColour
         Case Is = enmCompactPrintingColour.DEPARTMENT_COLOUR
            ' A split with a role type is coloured by that role type, and only a split without one
            ' falls back to its department's colours.
            If lHoursRosterWithDepts.Rows(lRowIndex).Days(lColIndex).RosterSplits(lSplitIndex).RoleType <> "" Then
               ' IndexOf gives -1 when the role type is not in the site's Allowances list. Listed
               ' role types take role colours, and all others take pay-group column colours.
               If _comodFiles.SiteSettings.Allowances.IndexOf(lHoursRosterWithDepts.Rows(lRowIndex).Days(lColIndex).RosterSplits(lSplitIndex).RoleType) <> -1 Then
                  _comodFiles.Colours.GetRoleColours(lHoursRosterWithDepts.Rows(lRowIndex).Days(lColIndex).RosterSplits(lSplitIndex).RoleType, lBackcolor, lForecolor)
               Else
                  _comodFiles.Colours.GetPayGroupColColours(lHoursRosterWithDepts.Rows(lRowIndex).Days(lColIndex).RosterSplits(lSplitIndex).RoleType, lBackcolor, lForecolor)
               End If
            Else
               _comodFiles.Colours.GetDeptColours(lHoursRosterWithDepts.Rows(lRowIndex).Days(lColIndex).RosterSplits(lSplitIndex).Department, lBackcolor, lForecolor)
            End If
         ' Matches the department case, except that a split with an empty role type keeps the
         ' starting colours instead of using department colours.
         Case Is = enmCompactPrintingColour.ROLE_COLOUR
            If lHoursRosterWithDepts.Rows(lRowIndex).Days(lColIndex).RosterSplits(lSplitIndex).RoleType <> "" Then
               If _comodFiles.SiteSettings.Allowances.IndexOf(lHoursRosterWithDepts.Rows(lRowIndex).Days(lColIndex).RosterSplits(lSplitIndex).RoleType) <> -1 Then
                  _comodFiles.Colours.GetRoleColours(lHoursRosterWithDepts.Rows(lRowIndex).Days(lColIndex).RosterSplits(lSplitIndex).RoleType, lBackcolor, lForecolor)
               Else
                  _comodFiles.Colours.GetPayGroupColColours(lHoursRosterWithDepts.Rows(lRowIndex).Days(lColIndex).RosterSplits(lSplitIndex).RoleType, lBackcolor, lForecolor)
               End If
            End If
         Case Is = enmCompactPrintingColour.QUALIFICATION_COLOUR
            ' Qualifications belong to the day, not the split, so every split on the same day gets
            ' the colours of the day's first qualification.
            If lHoursRosterWithDepts.Rows(lRowIndex).Days(lColIndex).ShiftQualifications.Count > 0 Then
               _comodFiles.Colours.GetQualificationColours(lHoursRosterWithDepts.Rows(lRowIndex).Days(lColIndex).ShiftQualifications(0), lBackcolor, lForecolor)
            End If
      End Select
      lText = GetShiftDetailString(lHoursRoster, lHoursRosterWithDepts, lRowIndex, lColIndex, lSplitIndex, lBreakPrinting)
      ' When the text is empty, a fixed message is shown instead and the chosen colours are never
      ' applied to the cell.
      If lText = "" Then
         lRow.Body.Text = StringTable.StringTable.GetMessageText(247438)
      Else
         lRow.Body.Text = lText
         lRow.Body.SetColours(lForecolor, lBackcolor)
      End If
      Return lRow
   End Function

   ''' <summary>
   ''' Builds the text for one split: the optional department, the optional role type, the start and
   ''' end times, and then either the day's break duration or the gap before the next split.
   ''' </summary>
   Private Function GetShiftDetailString(ByVal lHoursRoster As clHoursRoster, ByVal lHoursRosterWithDepts As clHoursRoster, ByVal lRowIndex As Integer, ByVal lColIndex As Integer, ByVal lSplitIndex As Integer, ByVal lBreakPrinting As enmBreakPrinting) As String
      Dim lType As String = lHoursRoster.Rows(lRowIndex).Days(lColIndex).RosterSplits(lSplitIndex).RoleType
      ' The department and role text come from lHoursRoster, while the break minutes and the
      ' neighbouring split times below come from lHoursRosterWithDepts.
      Dim lColour As String = lHoursRoster.Rows(lRowIndex).Days(lColIndex).RosterSplits(lSplitIndex).Department
      Dim lHour As String = ""
      ' The break minutes are for the whole day, so every split on that day gets the same duration
      ' text.
      Dim lAmount As Integer = GetRosterBreakMinutes(lHoursRosterWithDepts.Rows(lRowIndex).Days(lColIndex))
      Dim lValue As Double
      Dim lBreakPrintingLoc As enmBreakPrinting
      ' Breaks shorter than SplitBreakDifferential always use the duration form, whatever the
      ' caller asked for. For example, with a differential of 30, a 20-minute break is shown as a
      ' duration even under PRINT_BREAK_TIMES.
      If lAmount >= _comodFiles.GarviDex.SplitBreakDifferential Then
         lBreakPrintingLoc = lBreakPrinting
      Else
         lBreakPrintingLoc = enmBreakPrinting.DO_NOT_PRINT_BREAKS
      End If
      If lBreakPrintingLoc = enmBreakPrinting.DO_NOT_PRINT_BREAKS Then
         ' Zero and negative minutes also take this first branch, so in the duration form lHour is
         ' never empty and a duration is always appended. For example, 45 gives "45" plus the
         ' minutes text, 120 gives "2" plus the hours text, and 90 gives "1", the separator, "30"
         ' and the minutes text.
         If lAmount < 60 Then
            lHour = lAmount.ToString & StringTable.StringTable.GetMessageText(247184)
         ElseIf lAmount Mod 60 = 0 Then
            ' The division by 60 is done as a Double, and Truncate drops the fraction. For
            ' example, 150 / 60 = 2.5, which becomes 2, and the Mod gives the remaining 30.
            lValue = Math.Truncate(lAmount / 60)
            lHour = lValue.ToString & StringTable.StringTable.GetMessageText(247206)
         Else
            lValue = Math.Truncate(lAmount / 60)
            lHour = lValue.ToString & StringTable.StringTable.GetMessageText(247226) & (lAmount Mod 60).ToString & StringTable.StringTable.GetMessageText(247184)
         End If
      ElseIf lBreakPrintingLoc = enmBreakPrinting.PRINT_BREAK_TIMES Then
         ' The break-times form needs a following split, so the last split of a day gets no break
         ' text. For example, with two splits, split 0 shows its own end time and the start time
         ' of split 1.
         If lHoursRosterWithDepts.Rows(lRowIndex).Days(lColIndex).RosterSplits.Count > lSplitIndex + 1 Then
            lHour = StringTable.StringTable.GetMessageText(247234) & lHoursRosterWithDepts.Rows(lRowIndex).Days(lColIndex).RosterSplits(lSplitIndex).Span.EndTime.ToString(True, False) & StringTable.StringTable.GetMessageText(25248) & lHoursRosterWithDepts.Rows(lRowIndex).Days(lColIndex).RosterSplits(lSplitIndex + 1).Span.StartTime.ToString(True, False)
         End If
      End If

      ' Each optional part brings its own separator only when it is non-empty, so missing parts
      ' leave no stray separators. The start and end times are always present.
      Return If(lColour <> "", lColour & StringTable.StringTable.GetMessageText(4824), "") & If(lType <> "", StringTable.StringTable.GetMessageText(16838) & lType & StringTable.StringTable.GetMessageText(181342), "") &
         lHoursRoster.Rows(lRowIndex).Days(lColIndex).RosterSplits(lSplitIndex).Span.StartTime.ToString(False, False) & StringTable.StringTable.GetMessageText(63582) & lHoursRoster.Rows(lRowIndex).Days(lColIndex).RosterSplits(lSplitIndex).Span.EndTime.ToString(False, False) & If(lHour <> "", StringTable.StringTable.GetMessageText(4824) & lHour, "")
   End Function

   ''' <summary>
   ''' Adds one print section for the staff row whose code is pRosterCode. The steps are: fill the
   ''' hours roster, build the title, add the heading rows, apply the department filter, add the
   ''' staff row or rows, add the optional staff-count row, and style the columns.
   ''' </summary>
   Private Sub AddRosterSection(ByVal pGroupName As String, ByVal pGroup As clGroups.clPayGroup, ByVal pStartDate As Date, ByVal pRoster As clRoster, ByRef pPrintData As clPrintData, ByVal pDepartments As List(Of String),
                ByVal pPrintAllNotes As Boolean, ByVal pBreakPrinting As enmBreakPrinting, ByVal pUseStaffNameWhereNoRole As Boolean, ByVal pPrintWageInCost As Boolean, ByVal pWeekNumber As Integer,
                ByVal pPrintWorkedHoursOnly As Boolean, ByVal pTitle As String, ByVal pPrintRegoFileDepts As Boolean, ByVal pDoByDepartment As Boolean,
                ByVal pOrderBy As enmRosterSortOptions, ByVal pIndentDeptNames As Boolean,
                ByVal pSuppressNameForDepartment As Boolean, ByVal pSuppressShiftDurationIfNoAdvance As Boolean, ByVal pSuppressTotalHoursWorked As Boolean,
                ByVal pShowNoteInHoverText As Boolean, ByVal pStaffOrderListing As clStaff, ByVal pDeptNames As List(Of String), ByVal pOnlyUseRoleForOvertime As Boolean, ByVal pRosterCode As String)
      Dim lHoursRoster As New clHoursRoster
      Dim lSection As clPrintData.SectionDetail
      ' When OnlyPrintDaysWithShifts is on, a day column appears only if some row has splits on
      ' that day. The same AnyRowHasSplitsOnDay test is repeated for the notes, heading and count
      ' rows so that their cells stay in the same columns.
      Dim lOnlyPrintWorkedDays As Boolean = _comodFiles.GlobalSettings.Roster.OnlyPrintDaysWithShifts
      ' The only difference between the two fills is the department list: pDepartments normally,
      ' or pDeptNames when printing by department.
      If pDoByDepartment = False Then
         lHoursRoster.FillFromRoster(pStartDate, pGroup, pStaffOrderListing, pRoster, pDepartments, pOrderBy, pPrintRegoFileDepts, pIndentDeptNames, _comodFiles.GarviDex.PrintOtherDepts, True)
      Else
         lHoursRoster.FillFromRoster(pStartDate, pGroup, pStaffOrderListing, pRoster, pDeptNames, pOrderBy, pPrintRegoFileDepts, pIndentDeptNames, _comodFiles.GarviDex.PrintOtherDepts, True)
      End If

      Dim lCustomHeader As String = ""
      If _comodFiles.GlobalSettings.Roster.CustomHeader = True Then
         lCustomHeader = _comodFiles.GlobalSettings.Roster.CustomHeaderText & StringTable.StringTable.GetMessageText(4824)
      Else
         lCustomHeader = ""
      End If
      Dim lDeptList As String = ""
      ' Item(0) needs pDepartments to hold at least one entry whenever pDoByDepartment is False.
      If pDoByDepartment = False Then
         lDeptList = pDepartments.Item(0)
      ElseIf (pDeptNames IsNot Nothing AndAlso pDeptNames.Count <> _comodFiles.Depts.Items.Count) Then
         For lCount As Integer = 0 To pDeptNames.Count - 1
            If lDeptList <> "" Then
               lDeptList &= StringTable.StringTable.GetMessageText(16830)
            End If
            lDeptList &= pDeptNames(lCount)
         Next
      End If
      ' There are three title forms: the wage-cost title with a week or fortnight label and
      ' pWeekNumber, the worked-hours title with pTitle, and otherwise a date range with an
      ' optional rotation week. The department list is appended to each of them.
      If pPrintWageInCost = True OrElse pPrintWorkedHoursOnly = True Then
         If pDeptNames Is Nothing OrElse pDeptNames.Count = 0 Then
            If pPrintWageInCost = True Then
               lSection = pPrintData.Sections.Add(lCustomHeader & StringTable.StringTable.GetMessageText(246866) & IIf(_comodFiles.GarviDex.FortnightlyRoster, StringTable.StringTable.GetMessageText(246902), StringTable.StringTable.GetMessageText(246926)) & pWeekNumber.ToString & If(lDeptList = "", "", StringTable.StringTable.GetMessageText(4824) & lDeptList), 15, 15)
            Else
               lSection = pPrintData.Sections.Add(lCustomHeader & StringTable.StringTable.GetMessageText(246940) & pTitle & StringTable.StringTable.GetMessageText(32296) & If(lDeptList = "", "", StringTable.StringTable.GetMessageText(4824) & lDeptList), 15, 15)
            End If
         Else
            If pPrintWageInCost = True Then
               lSection = pPrintData.Sections.Add(lCustomHeader & StringTable.StringTable.GetMessageText(246866) & IIf(_comodFiles.GarviDex.FortnightlyRoster, StringTable.StringTable.GetMessageText(246902), StringTable.StringTable.GetMessageText(246926)) & pWeekNumber.ToString & If(lDeptList = "", "", StringTable.StringTable.GetMessageText(4824) & lDeptList), 15, 15)
            Else
               lSection = pPrintData.Sections.Add(lCustomHeader & StringTable.StringTable.GetMessageText(246940) & pTitle & StringTable.StringTable.GetMessageText(32296) & If(lDeptList = "", "", StringTable.StringTable.GetMessageText(4824) & lDeptList), 15, 15)
            End If
         End If
      Else
         Dim lExtraTitle As String = ""
         Dim lRotation As clSiteSettings.clRotating = _comodFiles.SiteSettings.RotatingRosters
         ' Rotation text is added only when rotating rosters are in use. It goes only into the
         ' date-range title, never into the wage or worked-hours titles.
         If lRotation.Use = True Then
            Dim lweek As TimeSpan = pStartDate - lRotation.StartDate
            ' The quotient uses / so it is a Double, and it is rounded rather than truncated when
            ' stored in the Integer. For example, a weekly roster with 4 rotation weeks and a
            ' start 11 days after the rotation start gives 11\7 = 1, Mod 4 = 1, plus 1 = week 2.
            ' Mod keeps the sign, so a start 7 days before the rotation start gives week 0.
            Dim lWeeknum As Integer = ((lweek.Days \ If(_comodFiles.GarviDex.FortnightlyRoster, 14, 7)) Mod lRotation.WeekCount) + 1
            lExtraTitle = StringTable.StringTable.GetMessageText(44902) & IIf(_comodFiles.GarviDex.FortnightlyRoster, StringTable.StringTable.GetMessageText(247068), StringTable.StringTable.GetMessageText(247056)) & StringTable.StringTable.GetMessageText(4832) & lWeeknum.ToString & StringTable.StringTable.GetMessageText(16844)
         End If
         lRotation = Nothing
         ' The date range always runs from pStartDate to six days later, whatever
         ' FortnightlyRoster is set to.
         If pDeptNames Is Nothing OrElse pDeptNames.Count = 0 Then
            lSection = pPrintData.Sections.Add(lCustomHeader & StringTable.StringTable.GetMessageText(247090) & Format(pStartDate, StringTable.StringTable.GetMessageText(218742)) & StringTable.StringTable.GetMessageText(63582) & Format(pStartDate.AddDays(6), StringTable.StringTable.GetMessageText(247118)) & lExtraTitle & If(lDeptList = "", "", StringTable.StringTable.GetMessageText(4824) & lDeptList), 15, 15)
         Else
            lSection = pPrintData.Sections.Add(lCustomHeader & StringTable.StringTable.GetMessageText(247090) & Format(pStartDate, StringTable.StringTable.GetMessageText(218742)) & StringTable.StringTable.GetMessageText(63582) & Format(pStartDate.AddDays(6), StringTable.StringTable.GetMessageText(247118)) & lExtraTitle & If(lDeptList = "", "", StringTable.StringTable.GetMessageText(4824) & lDeptList), 15, 15)
         End If
      End If
      lSection.AutoResize = True
      ' When the setting is on, the bottom text is attached to this section, to be printed at the
      ' foot of each section.
      If _comodFiles.GlobalSettings.Roster.PrintTextAtBottom = True Then
         lSection.DoPrintAtBottomOfEachSection = True
         lSection.PrintAtBottomOfEachSection = _comodFiles.GlobalSettings.Roster.TextToPrintAtBottom
      End If
      If pPrintAllNotes = True Then
         ' Notes are split by department only when the setting is on and at least one department
         ' exists.
         If pRoster.ContainsDailyNotes(pDepartments, _comodFiles.GlobalSettings.Roster.SepNotesByDept AndAlso _comodFiles.GarviDex.Departments.Count > 0) = True Then
            ' The ExtendNotes setting chooses a row height of 140 instead of 60 for the notes row.
            Dim lRow As New clPrintData.HeadingRowDetail(If(_comodFiles.GlobalSettings.Roster.ExtendNotes, 140, 60), modPrint.enumTextAlignment.MiddleCentre, 8, FontStyle.Bold, True)
            ' This empty first cell holds the name column, so each day's note lines up under its
            ' day column.
            lRow.Cells.AddText("", modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NONE, clPrintData.enumBorders.NONE, False, Nothing)
            For lCount As Integer = 0 To 6
               ' Notes are only taken for days 0 to 6, matching the seven day columns.
               If lOnlyPrintWorkedDays = False OrElse AnyRowHasSplitsOnDay(lHoursRoster.Rows, lCount) Then
                  Dim lCell As New clPrintData.CellDetail
                  ' The day's note text is looked up with pDepartments as the key when hover text
                  ' is wanted, and with an empty key otherwise.
                  If pShowNoteInHoverText = True Then
                     lCell.Body.Text = pRoster.Days(lCount)(pDepartments)
                  Else
                     lCell.Body.Text = pRoster.Days(lCount)("")
                  End If
                  lRow.Cells.Add(lCell)
               End If
            Next
            lSection.HeadingRows.Add(lRow)
         End If
      End If
      ' lHr holds the day names and lHr1 holds the first-column label followed by the dates. Both
      ' use the same day filter so that their columns line up.
      Dim lHr As New clPrintData.HeadingRowDetail(15, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Bold, False)
      lHr.Cells.AddText("", modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NONE, clPrintData.enumBorders.BOTTOM, False, Nothing)
      Dim lHr1 As New clPrintData.HeadingRowDetail(15, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Bold, False)
      lHr1.Cells.AddText(StringTable.StringTable.GetMessageText(29224), modPrint.enumTextAlignment.MiddleLeft, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.LEFT Or clPrintData.enumBorders.BOTTOM, False, Nothing)
      For lCount As Integer = 0 To 6
         If lOnlyPrintWorkedDays = False OrElse AnyRowHasSplitsOnDay(lHoursRoster.Rows, lCount) Then
            If lOnlyPrintWorkedDays = False OrElse AnyRowHasSplitsOnDay(lHoursRoster.Rows, lCount) Then
               lHr.Cells.AddText(_comodMain.GetWeekdayNameFromIndex(lCount, _comodFiles.GarviDex.StartingWeekDayIndex, False), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.ALL, False, Nothing)
               ' In wage-cost or worked-hours mode, lHr1 gets a fixed label per day only when
               ' pSuppressShiftDurationIfNoAdvance is True. Otherwise it gets no day cells at all,
               ' and each date appears only in the ordinary mode.
               If pPrintWageInCost = True OrElse pPrintWorkedHoursOnly = True Then
                  If pSuppressShiftDurationIfNoAdvance = True Then
                     lHr1.Cells.AddText(StringTable.StringTable.GetMessageText(80294), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.ALL, False, Nothing)
                  End If
               Else
                  lHr1.Cells.AddText(Format(pStartDate.AddDays(lCount), StringTable.StringTable.GetMessageText(22826)), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.ALL, False, Nothing)
               End If
            End If
         End If
      Next
      ' The total-hours heading goes on lHr1 only, and the last-column style at the end depends on
      ' the same PrintTotalHours setting.
      If _comodFiles.LocOpts.Roster.PrintTotalHours = True Then
         lHr1.Cells.AddText(StringTable.StringTable.GetMessageText(247246), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
      End If
      ' lHr is added before lHr1, so the day names print above the dates.
      lSection.HeadingRows.Add(lHr)
      lSection.HeadingRows.Add(lHr1)
      ' Rows(lIndex) is used below without a check, so pRosterCode must match a row in the filled
      ' hours roster.
      Dim lIndex As Integer = lHoursRoster.Rows.IndexOf(pRosterCode)
      ' The days from 0 to 6 that have no splits in any row are passed to the row builders
      ' together with lOnlyPrintWorkedDays.
      Dim lCountList = GetDaysWithoutSplits(lHoursRoster.Rows, 0, 6)
      ' lPrintRow starts as True, and only the department filter below can clear it.
      Dim lPrintRow As Boolean = True
      If pDeptNames IsNot Nothing AndAlso pDeptNames.Count > 0 Then
         If pDoByDepartment = True Then
            ' The scan covers 14 days only when both PrintAllDepartmentsIfShiftMatches and
            ' FortnightlyRoster are on, so in that case the row must have 14 Days.
            For lCount As Integer = 0 To If(_comodFiles.GlobalSettings.Roster.PrintAllDepartmentsIfShiftMatches = True AndAlso _comodFiles.GarviDex.FortnightlyRoster = True, 13, 6)
               Dim lDay As clHoursRoster.clDay = lHoursRoster.Rows(lIndex).Days(lCount)
               ' The scan stops at the first split whose department is in pDeptNames, leaving
               ' lPrintRow True, and otherwise it ends False. For example, with pDeptNames =
               ' {"A"}, a day 0 split in "B" sets False, then a day 1 split in "A" sets True and
               ' stops the scan.
               If lDay.RosterSplits.Count < 1 Then
                  lPrintRow = False
               End If
               For Each lSplit As clHoursRoster.clSplit In lDay.RosterSplits
                  If pDeptNames.Contains(lSplit.Department) Then
                     If _comodFiles.GlobalSettings.Roster.PrintAllDepartmentsIfShiftMatches = True Then
                        If lDay.RosterSplits.Count > 0 OrElse _comodFiles.GarviDex.FortnightlyRoster = False Then
                           lPrintRow = True
                           Exit For
                        Else
                           lPrintRow = False
                        End If
                     Else
                        lPrintRow = True
                        Exit For
                     End If
                  Else
                     lPrintRow = False
                  End If
               Next
               If lPrintRow = True Then
                  Exit For
               End If
               lDay = Nothing
            Next
         End If
      End If
      If lPrintRow = True Then
         ' lStaffIndex is -1 when the staff code is not found in pStaffOrderListing.
         Dim lStaffIndex As Integer = pStaffOrderListing.IndexOf(lHoursRoster.Rows(lIndex).StaffCode, True)
         ' A row is printed for staff in pDepartments, and also for staff missing from the listing
         ' when pPrintRegoFileDepts is False.
         If _comodMain.InDepartment(lHoursRoster.Rows(lIndex).StaffCode, pDepartments) OrElse (lStaffIndex = -1 AndAlso pPrintRegoFileDepts = False) Then
            Dim lUseRole As Boolean = False
            ' The hidden check is done only for staff found in the listing. When it returns True,
            ' lUseRole stays True and no row is added for this staff member.
            If lStaffIndex <> -1 Then
               lUseRole = RosterRules2.StaffRosterHelpers.IsHiddenOnPrintedRoster(pGroupName, lHoursRoster.Rows(lIndex).StaffCode)
            End If
            ' lHasOtherDepts stays True unless RequiresSplitRow is actually called to compute it.
            Dim lHasOtherDepts As Boolean = True
            If pSuppressNameForDepartment = False Then
               If _comodFiles.GarviDex.Departments.Count > 0 OrElse _comodFiles.GarviDex.PrintOtherDepts = True Then
                  lHasOtherDepts = RequiresSplitRow(lHoursRoster.Rows(lIndex))
               End If
            End If
            If lUseRole = False Then
               ' Consolidated time-only compact printing always uses the single-row AddStaffRow.
               ' Otherwise BuildRosterRows is chosen by the department and split-row tests below,
               ' and a suppressed name goes to AddStaffRow.
               If _comodFiles.LocOpts.Roster.CompactPrint = enmCompactPrinting.TIME_ONLY AndAlso _comodFiles.LocOpts.Roster.ConsolidateShifts = True Then
                  AddStaffRow(lSection, pGroupName, lStaffIndex, pUseStaffNameWhereNoRole, lHoursRoster.Rows(lIndex), pBreakPrinting, _
                              pStaffOrderListing, pOnlyUseRoleForOvertime, pGroup, lOnlyPrintWorkedDays, lCountList)
               Else
                  If pSuppressNameForDepartment = False Then
                     If _comodFiles.GarviDex.Departments.Count > 0 OrElse _comodFiles.GarviDex.PrintOtherDepts = True OrElse lHasOtherDepts = True Then
                        BuildRosterRows(lSection, pGroupName, lStaffIndex, pUseStaffNameWhereNoRole, lHoursRoster.Rows(lIndex), pBreakPrinting, _
                                        pStaffOrderListing, pOnlyUseRoleForOvertime, pGroup, lOnlyPrintWorkedDays, lCountList)
                     Else
                        AddStaffRow(lSection, pGroupName, lStaffIndex, pUseStaffNameWhereNoRole, lHoursRoster.Rows(lIndex), pBreakPrinting, _
                                    pStaffOrderListing, pOnlyUseRoleForOvertime, pGroup, lOnlyPrintWorkedDays, lCountList)
                     End If
                  Else
                     AddStaffRow(lSection, pGroupName, lStaffIndex, pUseStaffNameWhereNoRole, lHoursRoster.Rows(lIndex), pBreakPrinting, _
                                 pStaffOrderListing, pOnlyUseRoleForOvertime, pGroup, lOnlyPrintWorkedDays, lCountList)
                  End If
               End If
            End If
         End If
      End If
      ' When pSuppressTotalHoursWorked is True, this adds a row with the staff count for each
      ' shown day, using the roles counted in worked hours for pGroup and filtered by pDepartments
      ' and pDeptNames.
      If pSuppressTotalHoursWorked = True Then
         Dim lTotal As New clPrintData.RowDetail(45, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
         lTotal.Cells.AddText(StringTable.StringTable.GetMessageText(217838), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
         For lCount As Integer = 0 To 6
            If lOnlyPrintWorkedDays = False OrElse AnyRowHasSplitsOnDay(lHoursRoster.Rows, lCount) Then
               lTotal.Cells.AddText(CStr(pRoster.StaffCountOnDay(pDepartments, lCount, _comodMain.GetRolesCountedInWorkedHours(pGroup, False, True), pDeptNames)), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
            End If
         Next
         lSection.Rows.Add(lTotal)
      End If
      ' Column 0 (the names) is left-aligned and bold. The columns from 1 up to two below
      ' lSection(False) are centred with a left border, and the column one below lSection(False)
      ' is right-aligned only when PrintTotalHours is on.
      lSection.ApplyColumnStyle(0, modPrint.enumTextAlignment.MiddleLeft, 14, FontStyle.Bold, clPrintData.enumBorders.NotSet)
      For lcount As Integer = 1 To lSection(False) - 2
         lSection.ApplyColumnStyle(lcount, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular, clPrintData.enumBorders.LEFT)
      Next
      If _comodFiles.LocOpts.Roster.PrintTotalHours = True Then
         lSection.ApplyColumnStyle(lSection(False) - 1, modPrint.enumTextAlignment.MiddleRight, 12, FontStyle.Regular, clPrintData.enumBorders.LEFT)
      End If

   End Sub
End Module
End Namespace
