' Builds the staff list from which a staff member is picked for one roster line. Initialise stores
' the caller's roster context, sets up column and title text, looks up the staff member already on
' the line, then calls PopulateStaffList. PopulateStaffList rebuilds the list view by passing
' every current staff record through a chain of filters. DoPayGroupFiltering repeats that rebuild
' with a name search. PayGroupCode, _sSplitString and PayGroupCodes are set in Initialise and read
' on every rebuild, so Initialise must run first.
Imports ObsaTo
Imports WelroDex.Cloud.Session
Namespace WelroDex
Partial Public Class frmStaffSelect_API
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the full name of the staff member passed in as StaffCode. It is set only when that
    ''' code is found among current staff, and PopulateStaffList adds that member's row only when it
    ''' is non-empty.
    ''' </summary>
    Private _sSplitString As String

    ''' <summary>
    ''' Every field that PopulateStaffList reads is assigned before the call near the end. So
    ''' ThisLineRoster, SplitDepartments, SplitRoles, DepartmentFilter and PayGroupCodes must not be
    ''' Nothing. The two split lists are copied item by item, so later changes to the caller's lists
    ''' do not reach this form.
    ''' </summary>
    Protected Sub Initialise(ByVal ParentForm As iParent, ByVal DeselectString As String, ByVal ShowSurnameLast As Boolean, ByVal DepartmentFilter As List(Of String), ByVal StaffCode As String, ByVal SplitDepartments As List(Of String), ByVal SplitRoles As List(Of String), ByVal NewCurrentDay As Date, ByVal DayIndex As Integer, ByVal CostingTimesheet As Core.Timesheet, ByVal ThisLineRoster As Core.APIIDList(Of Core.Timesheet.Split), ByVal Roster As Core.Roster, ByVal isLastRow As Boolean, ByVal Qualifications As List(Of String))
        ' ThisLineRoster like before, but always populated
        ' Enables us to calculate costs for the original line if it's already rostered
        btnCalcCosts.Visible = ThisLineRoster.Count > 0
        Me.CostingTimesheet = CostingTimesheet
        CurrentRoster = Roster
        Me.ThisLineRoster = ThisLineRoster
        Me.DayIndex = DayIndex

        Me.Text = "Staff Select"
        ParentCallback = ParentForm
        Me.AvailableStaffCodes = New List(Of String)
        For Index As Integer = 0 To SplitDepartments.Count - 1
            Me.AvailableStaffCodes.Add(SplitDepartments(Index))
        Next
        Me.RosteredStaffCodes = New List(Of String)
        For Index As Integer = 0 To SplitRoles.Count - 1
            Me.RosteredStaffCodes.Add(SplitRoles(Index))
        Next
        Me.DepartmentFilter = DepartmentFilter
        Me.DeselectText = DeselectString
        Me.IsLoaded = ShowSurnameLast
        ' With an empty filter the first column reads "Group". A filter of "Bar" and "Kitchen"
        ' gives the header "Bar, Kitchen".
        Select Case Me.DepartmentFilter.Count
            Case 0
                lvwStaff.Columns.Item(0).Text = "Group"
            Case Else
                Dim sText As String = ""
                For Counter As Integer = 0 To Me.DepartmentFilter.Count - 1
                    If sText <> "" Then
                        sText &= ", "
                    End If
                    sText &= Me.DepartmentFilter(Counter)
                Next
                lvwStaff.Columns.Item(0).Text = sText
        End Select
        'First try to find existing name...
        PayGroupCode = StaffCode
        If StaffCode <> "" Then
            ' IndexOf gives -1 when the code is not among current staff. In that case
            ' _sSplitString and the pay fields keep their earlier values, and only PayGroupCode
            ' carries the code.
            Dim Pos As Integer = App.RosterHelpers.CurrentStaff.IndexOf(StaffCode, False)
            If Pos <> -1 Then
                _sSplitString = App.RosterHelpers.CurrentStaff(Pos).FullName(Not IsLoaded, True, False, False)
                SelectedDepartment = RosterRules2.StaffRosterHelpers.GetFirstDepartmentName(modSession.Username, StaffCode)
                PayGroupName = App.RosterHelpers.CurrentStaff(Pos).PayGroup
                FilterText = App.RosterHelpers.CurrentStaff(Pos).PayLevel
                BaseHourlyRate = App.RosterHelpers.CurrentStaff(Pos).BaseHourlyRate
            End If
        End If

        ' The already-rostered key label is shown only when departments exist and either
        ' department setting is on. The key group is widened to fit the label, or shrunk by the
        ' label's width when it is hidden.
        If _comodFiles.GarviDex.Departments.Count > 0 AndAlso (_comodFiles.SiteSettings.SiteLevelSalesByDepartment OrElse _comodFiles.Depts.Use) Then
            'OK display it...
            _lblAlreadyRostered.Visible = True
            grpKey.Size = New System.Drawing.Size(grpKey.Left + _lblAlreadyRostered.Width + _lblAlreadyRostered.Left + 10, 42)
        Else
            _lblAlreadyRostered.Visible = False
            grpKey.Size = New System.Drawing.Size(grpKey.Width - _lblAlreadyRostered.Width, grpKey.Height)
        End If

        ' Round-tripping through the short date string drops the time part, so 14:30 on a day
        ' becomes midnight of that day.
        CurrentDay = CDate(NewCurrentDay.ToShortDateString)
        IsCalculating = isLastRow
        ' Check boxes and Select All appear only on the last row when no staff member is assigned
        ' yet.
        If isLastRow AndAlso StaffCode = "" Then
            lvwStaff.CheckBoxes = True
            chkSelectAll.Visible = True
        End If
        Dim thispay As clGroups.clPayGroup

        ' Group names come from the pay group in force right now, not on CurrentDay.
        thispay = _comodFiles.Groups.GetPayGroupAt(Now)

        ' Set the Groups
        For Counter As Integer = 0 To thispay.Groups.Count - 1
            UctComboboxChecklist1.Items.Add(thispay.Groups(Counter).Name)
        Next

        ' Set the Qualifications
        If Qualifications IsNot Nothing Then
            PayGroupCodes = Qualifications
        End If

        If PayGroupCodes.Count > 0 Then
            Dim sQuals As String = ""
            For Counter As Integer = 0 To PayGroupCodes.Count - 1
                If sQuals <> "" Then sQuals &= ", "
                sQuals &= _comodFiles.Qualification.QualificationNameFromCode(PayGroupCodes(Counter))
            Next

            ' Two required codes whose names are X and Y give the title "Staff Select - Requires:
            ' X, Y".
            Me.Text &= " - Requires: " & sQuals
        End If

        ' Here we have an ALL groups option
        UctComboboxChecklist1.Items.Insert(0, "ALL staff")
        PopulateStaffList("")

        ' Budget figures are worked out only for a line that is already rostered, the same test
        ' that shows btnCalcCosts.
        If Me.ThisLineRoster.Count > 0 Then
            UpdateBudgetColumn()
        End If

        ' In WinForms, assigning ListViewItemSorter sorts the items at once on column 0.
        lvwStaff.ListViewItemSorter = New ColumnComparer(0, DeselectText)

    End Sub
    ''' <summary>
    ''' The list is rebuilt from scratch, so the current PayGroupFilter and the given search both
    ''' apply.
    ''' </summary>
    Protected Sub DoPayGroupFiltering(Optional ByVal sSearch As String = "")
        PopulateStaffList(sSearch)
    End Sub
    Private Sub HandleCloseClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Just leave - no code required
        Me.Close()
    End Sub

    ''' <summary>
    ''' A staff member is listed only after passing every test in turn: roster end, qualification,
    ''' not terminated, department filter, own departments, allowances, not already chosen, pay
    ''' group, and name search. The search is a case-insensitive substring match on "FirstName
    ''' Surname", so "ann" matches "Joanne Smith".
    ''' </summary>
    Private Sub PopulateStaffList(Optional ByVal sSearch As String = "")
        Dim ThisItem As ListViewItem
        Dim RosterEnd As Date
        Dim bDisabled As Boolean
        Dim iStaffIndex As Integer

        lvwStaff.Items.Clear()
        RosterEnd = CurrentRoster.EndDate

        For Counter As Integer = 0 To App.RosterHelpers.CurrentStaff.Count - 1
            ' Termination before the roster end excludes someone only on a normal roster. The
            ' IsTerminated test below still excludes anyone terminated.
            If Not (App.RosterHelpers.CurrentStaff(Counter).WasTerminatedBefore(RosterEnd) AndAlso App.RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER) Then
                ' Qualification
                If PayGroupCodes.Count = 0 OrElse IsStaffQualified(App.RosterHelpers.CurrentStaff(Counter).Code) Then
                    If App.RosterHelpers.CurrentStaff(Counter).IsTerminated = False Then
                        ' Check Department - could be multiple
                        If _comodMain.InDepartment(App.RosterHelpers.CurrentStaff(Counter).Code, DepartmentFilter) Then
                            If IsStaffInDepartments(App.RosterHelpers.CurrentStaff(Counter).Code) Then
                                If HasValidAllowances(App.RosterHelpers.CurrentStaff(Counter).Code) Then
                                    If Not ParentCallback.ExtAlreadyChosen(App.RosterHelpers.CurrentStaff(Counter).Code, bDisabled) Then
                                        ' Group/Level
                                        If PayGroupFilter.Count = 0 OrElse PayGroupFilter.Contains(App.RosterHelpers.CurrentStaff(Counter).PayGroup) Then
                                            ' Search
                                            If sSearch = "" OrElse (App.RosterHelpers.CurrentStaff(Counter).FirstName & " " & App.RosterHelpers.CurrentStaff(Counter).Surname).ToUpper.IndexOf(sSearch.ToUpper) <> -1 Then
                                                ' The member already on the line is left out here
                                                ' and added below with the True flag, whatever the
                                                ' filters say.
                                                If App.RosterHelpers.CurrentStaff(Counter).Code <> PayGroupCode Then
                                                    PopulateStaffRow(App.RosterHelpers.CurrentStaff(Counter), False, bDisabled)
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next
        ' With no staff member on the line, neither the current row nor the deselect row is added.
        If PayGroupCode = "" Then
            Exit Sub
        End If

        If _sSplitString <> "" Then
            ' The code was found during Initialise (_sSplitString is non-empty), so this lookup is
            ' expected to succeed.
            iStaffIndex = App.RosterHelpers.CurrentStaff.IndexOf(PayGroupCode, False)
            PopulateStaffRow(App.RosterHelpers.CurrentStaff(iStaffIndex), True, False)
        End If

        If DeselectText = "" Then
            Exit Sub
        End If

        ' Make new one
        ThisItem = lvwStaff.Items.Insert(0, DeselectText)
        ThisItem.Tag = DeselectText
        ThisItem.SubItems.Add("")
        ThisItem.SubItems.Add("")
        ThisItem.SubItems.Add("")
        ThisItem.SubItems.Add("")
        ThisItem.SubItems.Add("")
    End Sub

    ''' <summary>
    ''' Returns True as soon as the staff member holds any one of the required codes, and False if
    ''' none match or the list is empty.
    ''' </summary>
    Private Function IsStaffQualified(ByVal StaffCode As String) As Boolean
        For Counter As Integer = 0 To PayGroupCodes.Count - 1
            If RosterRules2.StaffRosterHelpers.InQualification(modSession.Username, StaffCode, PayGroupCodes(Counter)) Then
                Return True
            End If
        Next
        Return False
    End Function

End Class
End Namespace
