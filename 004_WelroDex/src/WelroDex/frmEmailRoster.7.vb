' Builds and filters the grid of staff who can be emailed a roster, and fills the roster-date and
' department pickers that drive it. PrepareRosterForEmail fills the mHours table from the roster,
' adds one grid row for each staff member who has an email address, then sets each row's
' visibility from the department filter, zero-hours rules and the changed-staff list.
' LoadRosterDates and LoadDepartmentList fill cboRoster and cmbDeptList. ReloadRosterOptions and
' DeptSelectionChanged then rerun the grid build through cboRoster_SelectedIndexChanged. The
' methods share _emailWeekly, _currentRoster, ListOfChangedStaffCodes and ShowDiffList as form
' state.
Imports WelroDex.Cloud.Session
Imports App
Imports AppSettings
Imports RosterRules2
Imports Helpers2
Imports RosterComparisons

Namespace WelroDex
Partial Public Class frmEmailRoster
    Inherits Form


    ''' <summary>
    ''' DifferenceList switches on changed-staff mode when it is not Nothing, and its keys are staff
    ''' codes. During capture, a clone of NewLookRosterObjectPassedIn is used in place of prstUse.
    ''' </summary>
    Protected Sub PrepareRosterForEmail(ByVal StartDate As Date, ByVal prstUse As clRoster, ByVal WeekByWeek As Boolean, ByVal SecondWeekOfFortnight As Boolean, ByVal DifferenceList As SortedList(Of String, String))
        Dim rDepts As New List(Of String)   'for the new dept filter
        Dim rstUse As clRoster = Clone(prstUse)

        ListOfChangedStaffCodes = DifferenceList
        If ControlHelpers.CaptureInProgress AndAlso NewLookRosterObjectPassedIn IsNot Nothing Then
            rstUse = Clone(NewLookRosterObjectPassedIn)
        End If

        Call SetupGrdMain()
        ' Redraw stays off while rows are added and hidden, and is turned back on only after
        ' sorting and auto-sizing at the end.
        grdMain.Redraw = False

        ShowDiffList = (ListOfChangedStaffCodes IsNot Nothing)
        If Not ControlHelpers.CaptureInProgress Then
            For I As Integer = grdMain.Rows.Fixed To grdMain.Rows.Count - 1
                If CBool(grdMain(I, StringTable.StringTable.GetMessageText(320574))) And grdMain.Rows(I).Visible Then
                    Dim Staffcode As String = grdMain(I, StringTable.StringTable.GetMessageText(67442))
                    If rDepts.Contains(Staffcode) = False Then
                        rDepts.Add(Staffcode)
                    End If
                End If
            Next
        End If

        ' Keeps the roster actually used, which during capture is the passed-in one, as the form's
        ' current roster.
        _currentRoster = rstUse

        mHours.FillFromRoster(StartDate, Groups.GetPayGroupAt(StartDate), RosterHelpers.CurrentStaff, rstUse, New List(Of String)(), GlobalSettings.Roster.SortPrintedRoster, GlobalSettings.Roster.DoNotPrintUnassignedShiftsOnRoster, chkSendNoShiftToOtherStaff.Checked, False, True)


        For R As Integer = 0 To mHours.Rows.Count - 1
            Dim AddToGrid As Boolean = True

            If WeekByWeek Then
                ' In week-by-week mode only the week being sent is checked. For example, if
                ' SecondWeekOfFortnight is True, the checkbox is unticked and week 2 has 0
                ' minutes, AddToGrid is False even when week 1 has shifts.
                AddToGrid = (SecondWeekOfFortnight AndAlso (chkSendNoShiftToOtherStaff.Checked OrElse mHours.Rows(R).MinutesRosteredForWeek2(False) > 0) OrElse Not SecondWeekOfFortnight AndAlso (chkSendNoShiftToOtherStaff.Checked OrElse mHours.Rows(R).MinutesRosteredForWeek1(False) > 0))
            Else
                AddToGrid = (mHours.Rows(R).MinutesRosteredTotal(False, If(GarviDex.FortnightlyRoster, 13, 6)) > 0 OrElse chkSendNoShiftToOtherStaff.Checked = True)
            End If
            Dim mrt As Long = mHours.Rows(R).MinutesRosteredTotal(False, If(GarviDex.FortnightlyRoster, 13, 6))

            ' Staff who would be dropped are added back when their code is a key in the
            ' changed-staff list, so a staff member whose shifts were all removed still gets a
            ' row.
            If (ShowDiffList AndAlso Not AddToGrid) Then ' 12 March 2015: don't want to include chkSendNoShiftToOtherStaff.Checked, as if chk is checked, they should be included in the grid, so that the options are there to untick Send and tick Include in Message for particular staff
                Dim SCode As String = mHours.Rows(R).StaffCode
                If Not String.IsNullOrEmpty(SCode) Then
                    If ListOfChangedStaffCodes.ContainsKey(SCode) Then
                        AddToGrid = True
                    End If
                End If
            End If


            If AddToGrid Then
                Dim Code As String = mHours.Rows(R).StaffCode
                Dim SI As Integer = RosterHelpers.CurrentStaff.IndexOf(Code, False)
                ' Codes not found in CurrentStaff (index -1) get no row.
                If SI <> -1 Then

                    Dim StaffName As String = RosterHelpers.CurrentStaff(SI).FullName(Not LocOpts.ShowSurnameLast, True, False, False)
                    Dim email As String = StaffRosterHelpers.GetEntryEmail(RosterHelpers.CurrentStaff(SI))
                    Dim StaffDepts As List(Of String) = StaffRosterHelpers.GetStaffDepartments(Cloud.Session.modSession.Username, RosterHelpers.CurrentStaff(SI).Code)
                    If StaffDepts IsNot Nothing Then StaffDepts.Sort()
                    ' Only staff with a non-empty email address get a grid row, so the row count
                    ' can be lower than mHours.Rows.Count.
                    If email <> "" Then
                        Dim row As C1.Win.C1FlexGrid.Row = grdMain.Rows.Add()

                        row(StringTable.StringTable.GetMessageText(320574)) = False
                        row(StringTable.StringTable.GetMessageText(29224)) = StaffName
                        row(StringTable.StringTable.GetMessageText(101256)) = email
                        row(StringTable.StringTable.GetMessageText(67442)) = RosterHelpers.CurrentStaff(SI).Code
                        row(StringTable.StringTable.GetMessageText(768174)) = True
                        ' The row keeps both the hours row object and its index R in mHours.
                        row(StringTable.StringTable.GetMessageText(768198)) = mHours.Rows(R)
                        row(StringTable.StringTable.GetMessageText(768214)) = R
                        With mHours.Rows(R)
                        End With
                        Dim deptString As String = ""
                        For D As Integer = 0 To StaffDepts.Count - 1
                            ' The separator is inserted only between names. With sorted
                            ' departments A and B the result is A, the separator text, then B.
                            deptString &= If(deptString <> "", StringTable.StringTable.GetMessageText(16830), "") & StaffDepts(D)
                        Next
                        row(StringTable.StringTable.GetMessageText(302606)) = deptString
                        ' A zero-total row only reaches this point when the checkbox is ticked or
                        ' the code is in the changed-staff list.
                        If mHours.Rows(R).MinutesRosteredTotal(False, If(GarviDex.FortnightlyRoster, 13, 6)) = 0 Then
                            row.StyleNew.BackColor = Color.Yellow   'flag redundant staff
                        End If
                        row(StringTable.StringTable.GetMessageText(768246)) = StaffDepts
                    End If

                End If
            End If

        Next

        ' The second pass decides visibility only. Rows are hidden, never removed, so code that
        ' loops over every grid row also reaches the hidden ones.
        For GRDROWS As Integer = grdMain.Rows.Fixed To grdMain.Rows.Count - 1
            Dim ShowThisRow As Boolean = True
            Dim StaffCodeThisRow As String = grdMain(GRDROWS, StringTable.StringTable.GetMessageText(67442))
            ' Department filtering applies only when departments are in use, the combo is shown
            ' and the row stored a department list. Otherwise the row stays visible at this step.
            If Depts.Use Then
                'filter on ROSTER DEPT FILTER ONLY
                If cmbDeptList.Visible Then
                    If grdMain(GRDROWS, StringTable.StringTable.GetMessageText(768246)) IsNot Nothing Then
                        ShowThisRow = RosterComparison.HasCommonItems(CType(grdMain(GRDROWS, StringTable.StringTable.GetMessageText(768246)), List(Of String)), LoadedDepts())
                        ShowThisRow = RosterComparison.HasCommonItems(CType(grdMain(GRDROWS, StringTable.StringTable.GetMessageText(768246)), List(Of String)), FiltertedDepts())
                    End If
                End If

            End If
            Dim ZeroHours As Boolean = False
            ' A row without an hours object in column 768266 counts as having zero hours.
            If Not grdMain(GRDROWS, StringTable.StringTable.GetMessageText(768266)) Is Nothing Then
                If (CType(grdMain(GRDROWS, StringTable.StringTable.GetMessageText(768266)), clHoursRoster.clRow).MinutesRosteredTotal(False, If(GarviDex.FortnightlyRoster, 13, 6)) = 0) Then ZeroHours = True
            Else
                ZeroHours = True
            End If
            If chkSendNoShiftToOtherStaff.Checked = False Then
                If ZeroHours Then   ' there are no hours rostered for this staff member so do not show.
                    ShowThisRow = False
                End If
            End If

            ' Changed-staff mode overrides every visibility decision made above and also resets
            ' the values in columns 320574 and 768174.
            If ShowDiffList Then
                ShowThisRow = False
                grdMain(GRDROWS, StringTable.StringTable.GetMessageText(320574)) = False
                grdMain(GRDROWS, StringTable.StringTable.GetMessageText(768174)) = True
                If StaffCodeThisRow <> "" Then
                    If Me.ListOfChangedStaffCodes.ContainsKey(StaffCodeThisRow) Then
                        ShowThisRow = True
                        grdMain(GRDROWS, StringTable.StringTable.GetMessageText(320574)) = True
                        grdMain(GRDROWS, StringTable.StringTable.GetMessageText(768174)) = False
                        ' When republishing is optional and column 0 is visible, a changed staff
                        ' member keeps 768174 True. UncheckFlaggedRows would then clear their
                        ' 320574 tick.
                        If RosterRepublishOptional(Cloud.Session.modSession.Username) Then
                            If grdMain.Cols(0).Visible Then grdMain(GRDROWS, StringTable.StringTable.GetMessageText(768174)) = True
                        End If
                    Else
                        ' This is the same as showing the row when it has hours or the checkbox is
                        ' ticked. A zero-hours, unchanged row with the checkbox unticked stays
                        ' hidden.
                        ShowThisRow = (ZeroHours AndAlso chkSendNoShiftToOtherStaff.Checked) OrElse Not ZeroHours
                        grdMain(GRDROWS, StringTable.StringTable.GetMessageText(320574)) = False
                        grdMain(GRDROWS, StringTable.StringTable.GetMessageText(768174)) = True
                    End If

                End If
            End If

            Dim cnt As Integer = rDepts.Count
            grdMain.Rows(GRDROWS).Visible = ShowThisRow

        Next

        ' Sorts ascending over the column range given by indexes 2 and 1, after visibility is set.
        grdMain.Sort(C1.Win.C1FlexGrid.SortFlags.Ascending, 2, 1)
        grdMain.AutoSizeCols()
        grdMain.Redraw = True

        PrepareRosterForEmail_lv_old(StartDate, rstUse, WeekByWeek, SecondWeekOfFortnight, DifferenceList)
    End Sub

    Protected Sub PrepareRosterForEmail_lv_old(ByVal StartDate As Date, ByVal rstUse As clRoster, ByVal WeekByWeek As Boolean, ByVal SecondWeekOfFortnight As Boolean, ByVal DifferenceList As SortedList(Of String, String))
    End Sub

    Private Sub SelectAllRows(sender As Object, e As EventArgs)
        ' Loops over every non-fixed row, including rows hidden by the filters.
        For I As Integer = grdMain.Rows.Fixed To grdMain.Rows.Count - 1
            grdMain(I, StringTable.StringTable.GetMessageText(320574)) = True
        Next
    End Sub

    ''' <summary>
    ''' Clears the 320574 value on each row whose 768174 value is True. In changed-staff mode these
    ''' are the unchanged staff, plus changed staff flagged for optional republish.
    ''' </summary>
    Private Sub UncheckFlaggedRows(sender As Object, e As EventArgs)
        For I As Integer = grdMain.Rows.Fixed To grdMain.Rows.Count - 1
            If grdMain(I, StringTable.StringTable.GetMessageText(768174)) = True Then
                grdMain(I, StringTable.StringTable.GetMessageText(320574)) = False
            End If
        Next
    End Sub

    Private Sub FormLoad(sender As Object, e As EventArgs)
        ' _emailWeekly must be read from the checkbox before LoadRosterDates, because that method
        ' uses it for the label text and for the date query.
        If mbInitialised Then
            _emailWeekly = chkWeekByWeek.Checked
            LoadRosterDates()
        End If
    End Sub

    Private Sub LoadRosterDates()

        Dim RostersList As List(Of String)

        Me.Label2.Text = StringTable.StringTable.GetMessageText(768282) & IIf(_emailWeekly, StringTable.StringTable.GetMessageText(125904), StringTable.StringTable.GetMessageText(125882)) & StringTable.StringTable.GetMessageText(768326)

        ' The combo is cleared first, so repeated calls replace the date list instead of adding to
        ' it.
        cboRoster.Items.Clear()

        RostersList = GetRosterFileDates(Me, RosterHelpers.RosterDate, RosterHelpers.IsLocked, False, _emailWeekly, True, Nothing, True, False, Nothing)

        If ControlHelpers.CaptureInProgress Then
            ' During capture the list holds only the passed-in start date. When chkWeekByWeek is
            ' visible and ticked, the start date plus 7 days is inserted first, so it becomes the
            ' selection.
            RostersList = New List(Of String)
            RostersList.Add(NewLookMtStartDate.ToString(StringTable.StringTable.GetMessageText(688938)))
            If chkWeekByWeek.Visible Then
                If chkWeekByWeek.Checked Then
                    Dim NextWeekStart As Date = NewLookMtStartDate.AddDays(7)
                    RostersList.Insert(0, NextWeekStart.ToString(StringTable.StringTable.GetMessageText(688938)))
                End If
            End If
        End If

        For row As Integer = 0 To RostersList.Count - 1
            cboRoster.Items.Add(RostersList.Item(row))
        Next

        ' An empty date list leaves the combo with no selection.
        If cboRoster.Items.Count > 0 Then
            cboRoster.SelectedIndex = 0
        End If

    End Sub

    ''' <summary>
    ''' The order matters: dates and departments are loaded before the handler runs, so the grid is
    ''' rebuilt against the freshly loaded lists.
    ''' </summary>
    Private Sub ReloadRosterOptions(sender As Object, e As EventArgs)
        If Not Me.DesignMode Then
            LoadRosterDates()
            LoadDepartmentList()
            SkinModule.SkinFormAndFitScreen(Me, True)
            cboRoster_SelectedIndexChanged(sender, e)
        End If
    End Sub

    Public Sub LoadDepartmentList()
        If Depts.Use = False Then
            cmbDeptList.Visible = False
            lbldept.Visible = False
        Else
            'Reload filtered cmbdeptlist with accessible depts
            Dim UserIndex As Integer = Access.LoggedInUserIndex
            ' LoadingData is raised for the whole loop and lowered afterwards, bracketing every
            ' Add call.
            cmbDeptList.LoadingData = True

            For Each dept As clGarviDexSettings.clDepartment In Depts.Items
                ' A user with a non-empty accessible-department list sees only those departments.
                ' An unknown user (index below 0) or one with an empty list sees all of them, and
                ' exceptions from Add on that path are ignored.
                If UserIndex >= 0 AndAlso Access.Users(UserIndex).AccessibleDepartments.Count > 0 Then
                    If Access.Users(UserIndex).AccessibleDepartments.Contains(dept.Name) Then
                        cmbDeptList.Add(dept.Name, True)
                    End If
                Else
                    Try
                        cmbDeptList.Add(dept.Name, True)
                    Catch ex As Exception

                    End Try
                End If
            Next

            cmbDeptList.LoadingData = False
        End If
    End Sub

    Public Sub LoadEmailAddresses()
        ' Rebuilds the grid by invoking the roster-selection handler directly, with cboRoster as
        ' sender and no event args.
        cboRoster_SelectedIndexChanged(cboRoster, Nothing)
    End Sub
    Public Function FiltertedDepts() As List(Of String)
        Dim resultList As List(Of String) = New List(Of String)()
        For i As Integer = 0 To cmbDeptList.SelectedItems.Count - 1
            resultList.Add(CStr(cmbDeptList.SelectedItems(i)))
        Next

        Return resultList
    End Function
    ''' <summary>
    ''' Returns every department loaded into the combo, whether it is ticked or not.
    ''' </summary>
    Public Function LoadedDepts() As List(Of String)
        Dim loadedList As List(Of String) = New List(Of String)()
        For i As Integer = 0 To cmbDeptList._Items.Count - 1
            loadedList.Add(CStr(cmbDeptList._Items(i)))
        Next

        Return loadedList
    End Function

    Private Sub DeptSelectionChanged(sender As Object, e As ucChkcombo.SelChangedEventArgs)

        ' Any change in the department selection rebuilds the grid, so the new department filter
        ' is applied at once.
        Call LoadEmailAddresses()

    End Sub

End Class

End Namespace
