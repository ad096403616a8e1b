' Builds roster print output and an hours-and-wages summary from roster data.
' PopulateHoursListView fills a ListView with per-staff minutes and wages for each pay-group
' column, gated by financial access permissions, and adds a totals row. BuildRosterPrintData
' copies its arguments into module-level fields. It then has RosterHelpers.NotifyRosterChanged
' refill RosterListView and turns that list into condensed and uncondensed page buffers plus a
' management layout. GenerateRosterPrintOutput reads those same module fields to produce output
' again, so it works from whatever BuildRosterPrintData last stored.
Imports WelroDex
Imports WelroDex.Cloud.Session
Imports ObsaTo.Core
Imports WelroDex.modEnums
Imports WelroDex.clGroups
Imports App
Imports RosterRules2

Namespace RosterPrinting2
Partial Module RosterPrintHelper


    ''' <summary>
    ''' Fills lv with one row per staff member in Departments who has minutes in any pay-group
    ''' column, then adds a totals row. The columns are name, pay group, one per g column, then a
    ''' row total. It exits before touching lv when g has no columns, and shows only headers when s
    ''' is Nothing. PeriodEndingDate is not read.
    ''' </summary>
    Public Sub PopulateHoursListView(ByVal g As clGroups.clPayGroup, ByVal PeriodEndingDate As Date, ByRef s As clSubmitted, ByVal Departments As List(Of String), ByRef lv As ListView)
        ' calculate the hours and costs of the staff for the roster period

        Dim i, i2 As Integer
        Dim HoursTotal, CostTotal As Single
        Dim tSpreadCols As Int32
        Dim DepartmentColumnWidth As Int32
        Dim lItem As ListViewItem
        Dim columns As Int32

        HoursTotal = 0
        CostTotal = 0

        columns = g.Columns.Count

        If columns = 0 Then
            'there are no columns, so forget it...
            Exit Sub
        End If

        With lv
            ' Clear removes both columns and items, so every call rebuilds lv from scratch.
            .Clear()
            .Columns.Add(StringTable.StringTable.GetMessageText(29224), 128, HorizontalAlignment.Left)
            .Columns.Add(StringTable.StringTable.GetMessageText(26730), 128, HorizontalAlignment.Left)

            DepartmentColumnWidth = (.Width - 156 - 128) / (columns + 1)
            If DepartmentColumnWidth < 55 Then DepartmentColumnWidth = 55

            DepartmentColumnWidth = 128

            With g
                For i = 0 To columns - 1
                    ' Column i of g lands at list column i + 2, and the row, totals and removal
                    ' loops below rely on that offset.
                    lv.Columns.Add(.Columns.Item(i).NameOrAlias, DepartmentColumnWidth, HorizontalAlignment.Right)
                Next

                lv.Columns.Add(StringTable.StringTable.GetMessageText(181262), DepartmentColumnWidth, HorizontalAlignment.Right)

                If s IsNot Nothing Then

                    tSpreadCols = 0

                    _comodMain.GetRolesCountedInWorkedHours(g, False, True)

                    ' dayHdts sums minutes per column across all shown staff, and totHdts sums
                    ' wages per column; both feed only the totals row.
                    Dim dayHdts(g.Columns.Count - 1) As Single, totHdts(g.Columns.Count - 1) As Single

                    ' cwcp is the award passed to every GetColumnWage call for the whole sheet.
                    Dim cwcp As CustomisedAward = _comodMain.UseCustomisedAwardFromTimesheetOrServer(s, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward)
                    For iRow As Int32 = 0 To s.Rows.Count - 1

                        ' iss locates this staff member in ClonedStaff so the
                        ' hidden-from-non-admins check can be made for each row.
                        Dim iss As Int32 = ClonedStaff.IndexOf(s.Rows(iRow).StaffCode, True)

                        If _comodMain.InDepartment(s.Rows(iRow).StaffCode, Departments) Then
                            Dim hasHours As Boolean = False
                            Dim dayTot As Single = 0
                            Dim totWage As Single = 0
                            ' For this staff member, rowHjrs holds minutes per column and
                            ' rowHwages holds wages per column.
                            Dim rowHjrs(g.Columns.Count - 1) As Single, rowHwages(g.Columns.Count - 1) As Single
                            For i = 0 To g.Columns.Count - 1
                                rowHjrs(i) = s.Rows(iRow).GetSplitColumnMinutes(i, Departments)
                                If rowHjrs(i) > 0 Then hasHours = True
                                ' Columns flagged ExclFromHrsPaid still show in their own cell and
                                ' in the column totals, but are left out of dayTot, the row's
                                ' total minutes.
                                If g.Columns(i).ExclFromHrsPaid = False Then
                                    dayTot += rowHjrs(i)
                                End If
                                ' The budget loading is applied to each column wage: with
                                ' PercentageBudgetLoading 10, a wage of 200 becomes 200 * 110 /
                                ' 100 = 220.
                                rowHwages(i) = s.Rows(iRow).GetColumnWage(i, False, s.Columns, cwcp, -1, ColumnFilter) * ((100 + GlobalSettings.Roster.PercentageBudgetLoading) / 100)

                                ' Access decides whether wages are summed. Admin-financial users
                                ' always get them; financial users get them only for staff not
                                ' hidden from non-admins; everyone else gets none. Minutes are
                                ' summed in every case.
                                If (_comodFiles.Access.Allowed(enumUserPerm.SEE_ADMIN_FINANCIALS)) Then
                                    'ShowFinancials
                                    totWage += rowHwages(i)
                                    dayHdts(i) += rowHjrs(i)
                                    totHdts(i) += rowHwages(i)
                                ElseIf (_comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) AndAlso (Not StaffRosterHelpers.IsHiddenFromNonAdmins(ClonedStaff(iss)))) Then

                                    totWage += rowHwages(i)
                                    dayHdts(i) += rowHjrs(i)
                                    totHdts(i) += rowHwages(i)

                                Else
                                    totWage += 0
                                    dayHdts(i) += rowHjrs(i)
                                    totHdts(i) += 0

                                End If


                            Next

                            ' Staff with no minutes in any column get no row, yet their dayTot and
                            ' totWage are still added to the grand totals below.
                            If hasHours Then
                                With lv.Items

                                    Dim m As ListViewItem.ListViewSubItem

                                    lItem = .Add(_comodMain.StaffName(ClonedStaff, True, LocOpts.ShowSurnameLast, s.Rows(iRow).StaffCode, False, False, "", False))
                                    ' tSpreadCols counts only rows actually added, so shading
                                    ' falls on the 1st, 3rd, 5th displayed rows.
                                    ' UseItemStyleForSubItems False lets each subitem keep its own
                                    ' colours.
                                    If tSpreadCols Mod 2 = 0 Then lItem.BackColor = System.Drawing.Color.FromArgb(_comodFiles.Colours.Standard.AlternateRowBackColour)
                                    lItem.UseItemStyleForSubItems = False

                                    m = Nothing

                                    m = lItem.SubItems.Add(s.Rows(iRow).PayGroup)

                                    If tSpreadCols Mod 2 = 0 Then m.BackColor = System.Drawing.Color.FromArgb(_comodFiles.Colours.Standard.AlternateRowBackColour)

                                    For i2 = 0 To g.Columns.Count - 1

                                        ' Zero-minute cells are left empty, and the column-removal
                                        ' pass at the end keys on empty text.
                                        If rowHjrs(i2) = 0 Then
                                            m = lItem.SubItems.Add("")
                                        Else
                                            If _comodFiles.Access.Allowed(enumUserPerm.SEE_ADMIN_FINANCIALS) Then
                                                ' Minutes are shown as hours (450 minutes is
                                                ' formatted from 7.5), followed by the wage under
                                                ' the same access rule used when summing.
                                                m = lItem.SubItems.Add(Format(rowHjrs(i2) / 60, StringTable.StringTable.GetMessageText(17134)) & StringTable.StringTable.GetMessageText(44902) & Format(rowHwages(i2), StringTable.StringTable.GetMessageText(245938)) & StringTable.StringTable.GetMessageText(16844))
                                            ElseIf _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) AndAlso (Not StaffRosterHelpers.IsHiddenFromNonAdmins(ClonedStaff(iss))) Then
                                                m = lItem.SubItems.Add(Format(rowHjrs(i2) / 60, StringTable.StringTable.GetMessageText(17134)) & StringTable.StringTable.GetMessageText(44902) & Format(rowHwages(i2), StringTable.StringTable.GetMessageText(245938)) & StringTable.StringTable.GetMessageText(16844))
                                            Else
                                                m = lItem.SubItems.Add(Format(rowHjrs(i2) / 60, StringTable.StringTable.GetMessageText(17134)))
                                            End If

                                        End If
                                        If tSpreadCols Mod 2 = 0 Then m.BackColor = System.Drawing.Color.FromArgb(_comodFiles.Colours.Standard.AlternateRowBackColour)

                                    Next


                                    If _comodFiles.Access.Allowed(enumUserPerm.SEE_ADMIN_FINANCIALS) Then
                                        m = lItem.SubItems.Add(Format(dayTot / 60, StringTable.StringTable.GetMessageText(17134)) & StringTable.StringTable.GetMessageText(44902) & Format(totWage, StringTable.StringTable.GetMessageText(245938)) & StringTable.StringTable.GetMessageText(16844))
                                    ElseIf _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) AndAlso (Not StaffRosterHelpers.IsHiddenFromNonAdmins(ClonedStaff(iss))) Then
                                        m = lItem.SubItems.Add(Format(dayTot / 60, StringTable.StringTable.GetMessageText(17134)) & StringTable.StringTable.GetMessageText(44902) & Format(totWage, StringTable.StringTable.GetMessageText(245938)) & StringTable.StringTable.GetMessageText(16844))
                                    Else
                                        m = lItem.SubItems.Add(Format(dayTot / 60, StringTable.StringTable.GetMessageText(17134)))
                                    End If
                                    ' The row-total cell gets fixed colours that override the
                                    ' alternate shading.
                                    m.BackColor = Color.DarkSeaGreen
                                    m.ForeColor = Color.White

                                    tSpreadCols += 1
                                End With ' staff member
                            End If

                            ' HoursTotal accumulates the wage totals and CostTotal the minutes,
                            ' and the grand-total cell below reads them that same way.
                            HoursTotal += totWage
                            CostTotal += dayTot

                        End If


                    Next

                    ' The totals row is added whenever s exists, even if no staff rows were added.
                    Dim lvi As ListViewItem = lv.Items.Add(StringTable.StringTable.GetMessageText(237476))
                    lvi.BackColor = Color.DarkSeaGreen
                    lvi.ForeColor = Color.White
                    lvi.SubItems.Add(StringTable.StringTable.GetMessageText(25248))

                    For i = 0 To g.Columns.Count - 1
                        If dayHdts(i) = 0 Then
                            lvi.SubItems.Add("")
                        Else
                            ' In the totals row the wage is appended whenever SEE_FINANCIALS is
                            ' allowed, checked once for the sheet rather than per staff member.
                            lvi.SubItems.Add(Format(dayHdts(i) / 60, StringTable.StringTable.GetMessageText(17134)) & If(_comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS), StringTable.StringTable.GetMessageText(44902) & Format(totHdts(i), StringTable.StringTable.GetMessageText(245938)) & StringTable.StringTable.GetMessageText(16844), ""))
                        End If
                    Next

                    If CostTotal = 0 Then
                        lvi.SubItems.Add("")
                    Else
                        lvi.SubItems.Add(Format(CostTotal / 60, StringTable.StringTable.GetMessageText(17134)) & If(_comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS), StringTable.StringTable.GetMessageText(44902) & Format(HoursTotal, StringTable.StringTable.GetMessageText(245938)) & StringTable.StringTable.GetMessageText(16844), ""))
                    End If

                    'remove any columns from view that have no entries
                    For i = lv.Columns.Count - 2 To 1 Step -1


                        ' The loop walks backwards from the column before the row total down to
                        ' the pay-group column, so removals don't shift indices still to be
                        ' checked. A column is dropped, with subitem i of every item, when its
                        ' totals-row cell is empty. The name column and row-total column are never
                        ' candidates.
                        If lvi.SubItems.Item(i).Text = "" Then
                            lv.Columns.RemoveAt(i)

                            For i2 = 0 To lv.Items.Count - 1
                                lv.Items.Item(i2).SubItems.RemoveAt(i)
                            Next

                        End If
                    Next


                End If


            End With

        End With

    End Sub

    ''' <summary>
    ''' Stores its arguments in module-level fields, then fills RosterListView through
    ''' NotifyRosterChanged. It converts that list into PageBuffer and UncondensedBuffer, either
    ''' once per department or once for the chosen groups, and finally builds the management layout
    ''' into PrtBfr. It always returns True; form is used only by ReadLocOpts.
    ''' </summary>
    Public Function BuildRosterPrintData(ByVal form As Form, ByRef PageBuffer As clPrintData, ByRef UncondensedBuffer As clPrintData, ByRef PrtBfr As clPrintData, ByVal StaffInfo As clStaff, ByVal Roster As clRoster, ByVal PeriodEndingDate As Date, ByVal Bounded As Boolean, ByVal HighlightActualHours As Boolean, ByVal Submitted As clSubmitted, ByVal RosterType As enumRosterType, ByVal weeks As Integer, ByVal contractor As String, ByVal IncludeOTInDayParticipationHours As Boolean, ByVal ShowFortnightlyRoster As Boolean, ByVal HighlightOvertime As Boolean, Optional ByVal weightsOnView As List(Of String) = Nothing, Optional ByRef NewPageTitleToNotePad As String = "", Optional ByRef ProgressMessageStr As String = "") As Boolean

        ' Nothing becomes an empty list so the later Count and loops work. groupPerson and
        ' RosterFileNames then refer to this same list.
        If weightsOnView Is Nothing Then weightsOnView = New List(Of String)

        Dim groupPerson As List(Of String) = weightsOnView

        Dim lv As New ListView

        ' Rotating rosters take the pay group in effect at GroupDate; other roster types use the
        ' current group.
        Dim thisDayGrp As clPayGroup = If(RosterType = enumRosterType.ROTATING_ROSTER, Groups.GetPayGroupAt(GroupDate), Groups.Current)

        ' GenerateRosterPrintOutput later reads these fields rather than any arguments, so it
        ' works from the values set here.
        SubmittedRoster = Clone(Of clSubmitted)(Submitted)
        PreviousRoster = Clone(Of clRoster)(Roster)
        ClonedStaff = Clone(Of clStaff)(StaffInfo)
        RosterListView = lv
        IncludeInactive = IncludeOTInDayParticipationHours
        ' LocOpts is loaded here, before the ShowSurnameLast reads further down.
        ReadLocOpts(form, "", "")
        IncludeUnassigned = ShowFortnightlyRoster
        RosterFileNames = groupPerson
        RosterStartDate = PeriodEndingDate
        CurrentRosterType = RosterType
        ExportFileName = contractor
        PageNumber = weeks
        BoolFlagText = CStr(HighlightOvertime)

        ' Bounded output covers every department in Depts.Items, one page set each, whatever
        ' weightsOnView holds.
        If Bounded Then
            Dim WorkingDept As String = ""

            For Each dept In Depts.Items
                WorkingDept = dept.Name
                Dim DeptGrp As New List(Of String)
                DeptGrp.Add(WorkingDept)

                ' The title is rebuilt for each department, and after the loop it is replaced by a
                ' fixed text, so the caller sees only that.
                NewPageTitleToNotePad = WorkingDept & StringTable.StringTable.GetMessageText(521958)
                ' RosterListView is refilled for one department, and both build calls that follow
                ' read it, so they must stay after this call.
                RosterHelpers.NotifyRosterChanged(modSession.Username, StaffInfo, IncludeOTInDayParticipationHours, IncludeUnassigned, RosterListView, RosterStartDate, DeptGrp, CBool(BoolFlagText), PreviousRoster, CurrentRosterType, SubmittedRoster, 0)
                PageBuffer = BuildPrintData(PageBuffer, RosterListView, DeptGrp, RosterStartDate, ClonedStaff, NewPageTitleToNotePad)
                UncondensedBuffer = BuildRosterPrintData(UncondensedBuffer, RosterListView, PeriodEndingDate, StaffInfo, NewPageTitleToNotePad & StringTable.StringTable.GetMessageText(4832))
            Next

            NewPageTitleToNotePad = StringTable.StringTable.GetMessageText(521972)
        Else
            RosterHelpers.NotifyRosterChanged(modSession.Username, StaffInfo, IncludeOTInDayParticipationHours, IncludeUnassigned, RosterListView, RosterStartDate, RosterFileNames, CBool(BoolFlagText), PreviousRoster, CurrentRosterType, SubmittedRoster, 0)

            If RosterFileNames.Count = 0 Then
                NewPageTitleToNotePad = StringTable.StringTable.GetMessageText(522020)
            Else
                ' A separator is inserted only once the title already has text, so a non-empty
                ' title passed in by the caller becomes a prefix of the joined names.
                For i = 0 To groupPerson.Count - 1
                    If NewPageTitleToNotePad <> "" Then NewPageTitleToNotePad &= StringTable.StringTable.GetMessageText(16830)
                    NewPageTitleToNotePad = NewPageTitleToNotePad & groupPerson(i)
                Next
                NewPageTitleToNotePad = NewPageTitleToNotePad & StringTable.StringTable.GetMessageText(521958)
            End If

            PageBuffer = BuildPrintData(PageBuffer, RosterListView, groupPerson, RosterStartDate, ClonedStaff, NewPageTitleToNotePad)
            UncondensedBuffer = BuildRosterPrintData(UncondensedBuffer, RosterListView, PeriodEndingDate, StaffInfo, "")
        End If


        ' PrtBfr is replaced, not appended to. Fortnightly rosters append a second week starting
        ' seven days later, built with the flag after DoNotPrintUnassignedShiftsOnRoster set to
        ' True.
        PrtBfr = ConvertMgmtData(RosterStartDate, thisDayGrp, SubmittedRoster, RosterFileNames, Bounded, LocOpts.ShowSurnameLast, CurrentRosterType = enumRosterType.ROTATING_ROSTER, PageNumber, CurrentRosterType = enumRosterType.TEMPLATE, ExportFileName, GlobalSettings.Roster.DoNotPrintUnassignedShiftsOnRoster, False, False, _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS), ClonedStaff)
        'if we have a fortnightly roster, we need the data of the second week as well
        If GarviDex.FortnightlyRoster Then PrtBfr.Append(ConvertMgmtData(RosterStartDate.AddDays(7), thisDayGrp, SubmittedRoster, RosterFileNames, Bounded, LocOpts.ShowSurnameLast, CurrentRosterType = enumRosterType.ROTATING_ROSTER, PageNumber, CurrentRosterType = enumRosterType.TEMPLATE, ExportFileName, GlobalSettings.Roster.DoNotPrintUnassignedShiftsOnRoster, True, False, _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS), ClonedStaff))

        Return True

    End Function

    ''' <summary>
    ''' Regenerates print output from the module fields. show replaces PageBuffer with the
    ''' management layout, including the second week when fortnightly. Otherwise it produces
    ''' per-department pages (bounded) or one combined set, uncondensed or condensed, each build
    ''' taking PageBuffer as input and returning the result back into it.
    ''' </summary>
    Public Sub GenerateRosterPrintOutput(show As Boolean,
                                      uncondensed As Boolean,
                                      ByRef PageBuffer As clPrintData,
                                      departments As List(Of String), bounded As Boolean, hideLeave As Boolean, highlightOvertime As Boolean)

        ' A new ListView on each call means nothing from a list view used by an earlier call
        ' carries over.
        RosterListView = New ListView

        ' Unlike BuildRosterPrintData, this looks up the rotating pay group at RosterStartDate.
        Dim thisDayGrp As clPayGroup = If(CurrentRosterType = enumRosterType.ROTATING_ROSTER, Groups.GetPayGroupAt(RosterStartDate), Groups.Current)


        If show Then

            PageBuffer = ConvertMgmtData(RosterStartDate, thisDayGrp, SubmittedRoster, RosterFileNames, bounded, LocOpts.ShowSurnameLast, CurrentRosterType = enumRosterType.ROTATING_ROSTER, PageNumber, CurrentRosterType = enumRosterType.TEMPLATE, ExportFileName, GlobalSettings.Roster.DoNotPrintUnassignedShiftsOnRoster, False, False, _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS), ClonedStaff)
            If GarviDex.FortnightlyRoster Then PageBuffer.Append(ConvertMgmtData(RosterStartDate.AddDays(7), thisDayGrp, SubmittedRoster, RosterFileNames, bounded, LocOpts.ShowSurnameLast, CurrentRosterType = enumRosterType.ROTATING_ROSTER, PageNumber, CurrentRosterType = enumRosterType.TEMPLATE, ExportFileName, GlobalSettings.Roster.DoNotPrintUnassignedShiftsOnRoster, True, False, _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS), ClonedStaff))

        ElseIf bounded Then

            For Each dept In Depts.Items
                CurrentDeptName = dept.Name
                Dim DeptGrp As New List(Of String)

                ' An empty RosterFileNames selects every department; otherwise only the listed
                ' departments are printed.
                If RosterFileNames.Contains(CurrentDeptName) OrElse RosterFileNames.Count = 0 Then
                    DeptGrp.Clear()
                    DeptGrp.Add(dept.Name)

                    RosterHelpers.NotifyRosterChanged(modSession.Username, ClonedStaff, True, hideLeave, RosterListView, RosterStartDate, DeptGrp, highlightOvertime, PreviousRoster, CurrentRosterType, SubmittedRoster, 0)

                    If uncondensed Then
                        ' Uncondensed pages use the five-argument BuildRosterPrintData and
                        ' condensed pages use BuildPrintData, with each department's result passed
                        ' on through PageBuffer.
                        PageBuffer = BuildRosterPrintData(PageBuffer, RosterListView, RosterStartDate, ClonedStaff, dept.Name & StringTable.StringTable.GetMessageText(522040))
                    Else
                        PageBuffer = BuildPrintData(PageBuffer, RosterListView, DeptGrp, RosterStartDate, ClonedStaff, dept.Name & StringTable.StringTable.GetMessageText(521958))
                    End If
                End If
            Next

        Else
            Dim WorkingDept As String = ""

            For Each dept As String In RosterFileNames
                WorkingDept = WorkingDept & dept & StringTable.StringTable.GetMessageText(16830)
            Next

            ' Two characters are cut off the end of the joined names. An empty list skips this, so
            ' Substring never gets a negative length.
            If WorkingDept <> "" Then WorkingDept = WorkingDept.Substring(0, WorkingDept.Length - 2)

            RosterHelpers.NotifyRosterChanged(modSession.Username, ClonedStaff, True, hideLeave, RosterListView, RosterStartDate, RosterFileNames, highlightOvertime, PreviousRoster, CurrentRosterType, SubmittedRoster, 0)

            If uncondensed Then
                PageBuffer = BuildRosterPrintData(PageBuffer, RosterListView, RosterStartDate, ClonedStaff, "")
            Else
                ' WorkingDept serves as the condensed page title; the uncondensed path gets an
                ' empty title instead.
                PageBuffer = BuildPrintData(PageBuffer, RosterListView, RosterFileNames, RosterStartDate, ClonedStaff, WorkingDept)
            End If

        End If


    End Sub

End Module
End Namespace
