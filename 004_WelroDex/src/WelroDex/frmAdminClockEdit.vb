' Shows one staff member's clock times for a single day and lets the user add, edit and delete
' times before writing the day back to the clock file. Initialise reads the day's clocks, merging
' in an external location's clocks when that option is on, and fills the staff combo and the list
' of times. Each list row carries a clTag with the full details of its time. Adding, editing or
' deleting a time goes through RebuildClockTimes, which rebuilds the whole list in sorted order
' and works out again which rows are clock-ins. The shared RosterHelpers.SelectedRole and
' SelectedDepartment values feed AddClockTime and clTag, so callers must set them before each row
' is added. btnOK_Click turns the rows back into clock records and writes the week's file.
Imports ObsaTo.Core
Imports ClockOn.Rules
Imports ClockRoleHelpers
Imports MessageDialogs

Namespace WelroDex
Public Class frmAdminClockEdit

#Region "Private Declarations"
    ''' <summary>
    ''' The parent form, asked in Initialise which staff are already clocked so they are left out of
    ''' the combo.
    ''' </summary>
    Private frmAdminClock As frmAdminClock
    ''' <summary>
    ''' The day index passed to the constructor. Initialise uses it to pick the day from the clock
    ''' data.
    ''' </summary>
    Private ClockingStaffIndex As Integer
    ''' <summary>
    ''' The day being edited. New times and saved times are built from this date.
    ''' </summary>
    Private AdminClockingDate As Date
    ''' <summary>
    ''' The staff code passed in for editing. It is empty when the form adds times for a staff
    ''' member chosen from the combo.
    ''' </summary>
    Private strEditStaffCode As String = ""
#End Region

    ''' <summary>
    ''' Parameterless constructor used by the designer. It skips Initialise, so the form has no
    ''' data.
    ''' </summary>
    Protected Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Sub New(ByVal ParentForm As frmAdminClock, ByVal ClockDate As DateTime, ByVal DayIndex As Integer, Optional ByVal EditStaffCode As String = "")
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        If Not ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
            ' Skipped in the designer, so design-time loading does not read clock files.
            Call Initialise(ParentForm, ClockDate, DayIndex, EditStaffCode)
        End If

    End Sub
    ''' <summary>
    ''' Loads the day's times for the form. With no EditStaffCode, the combo lists the staff who can
    ''' be clocked and the time list stays empty. With an EditStaffCode, the combo is locked to that
    ''' one person and their existing times for the day are loaded.
    ''' </summary>
    Protected Sub Initialise(ByVal ParentForm As frmAdminClock, ByVal ClockDate As DateTime, ByVal DayIndex As Integer, Optional ByVal EditStaffCode As String = "")
        Dim clsClockTimes As clClockTimes
        Dim lcClockTimes As ClockTimes
        Dim dtFileStart As Date
        Dim blnNoStaff As Boolean
        Dim lcExternalClockTimes As ClockTimes
        Dim clsExternalClockTimes As clClockTimes
        Dim intStaff As Integer
        Dim strName As String
        Dim strEditName As String
        Dim intStaffIndex As Integer
        Dim clsClockDayTimes As clClockTimes.clDay
        Dim intIndex As Integer
        Dim intLastTime As Integer
        Dim intTime As Integer
        Dim clsClock As clClockTimes.clClock

        frmAdminClock = ParentForm

        'Read in the current host's clocks
        lcClockTimes = Nothing
        ' Start and end are both ClockDate, so only that one day is read.
        ClockTimeUtilsv2_0.modAPIClockTimev2_0.Read(Me, Cloud.Session.modSession.Username, ClockDate, ClockDate, Nothing, lcClockTimes, True, False)
        ' The clock file name for the date is parsed as a date, which gives the start date of the
        ' file. The conversion below uses it to place each day.
        dtFileStart = CDate(_comodMain.GetClockFileName(ClockDate, False))
        clsClockTimes = ClockTimeUtilsv2_0.modAPIClockTimev2_0.ConvertToclClockTimesForPrinting(lcClockTimes, dtFileStart)

        'Merge in the times from the external location
        If _comodFiles.GarviDex.ReadClockTimesFromExternalLocation Then
            lcExternalClockTimes = Nothing
            ClockTimeUtilsv2_0.modAPIClockTimev2_0.Read(Me, _comodFiles.GarviDex.ExternalClockFileUsername, ClockDate, ClockDate, Nothing, lcExternalClockTimes, True, False)
            clsExternalClockTimes = ClockTimeUtilsv2_0.modAPIClockTimev2_0.ConvertToclClockTimesForPrinting(lcExternalClockTimes, dtFileStart)
            ' The external clocks are merged into the host's clocks against the current staff
            ' list, so the edit view shows both.
            clsClockTimes = _comodMain.MergeClockTimes(App.RosterHelpers.CurrentStaff, clsClockTimes, clsExternalClockTimes)
        End If

        ClockingStaffIndex = DayIndex
        AdminClockingDate = ClockDate
        ' Columns 0 and 1 (time and location) already exist. Role and department columns are added
        ' only for the prompts that are enabled.
        lblStaff.Text = "Application ID:"

        'Add columns as needed
        If ClockOnHelpers.IsRolePromptEnabled() AndAlso ClockOnHelpers.IsDeptPromptEnabled() Then
            lvwTimes.Columns.Add("Department")
            ' Each added column is sized to the list width minus the first column and 5 pixels.
            ' For example, a list 400 wide with a 120-wide first column gives a 275-wide column.
            lvwTimes.Columns(2).Width = lvwTimes.Width - lvwTimes.Columns(0).Width - 5
            lvwTimes.Columns.Add("Role")
            lvwTimes.Columns(3).Width = lvwTimes.Width - lvwTimes.Columns(0).Width - 5
        ElseIf ClockOnHelpers.IsRolePromptEnabled() Then
            lvwTimes.Columns.Add("Role")
            lvwTimes.Columns(2).Width = lvwTimes.Width - lvwTimes.Columns(0).Width - 5
        ElseIf ClockOnHelpers.IsDeptPromptEnabled() Then
            lvwTimes.Columns.Add("Department")
            lvwTimes.Columns(2).Width = lvwTimes.Width - lvwTimes.Columns(0).Width - 5
        End If

        strEditStaffCode = EditStaffCode
        blnNoStaff = True

        ' An empty EditStaffCode means this is a new clocking for a staff member picked from the
        ' combo.
        If EditStaffCode = "" Then
            Me.Text = "Clock Times"

            'Load in all staff that can be clocked
            For intStaff = 0 To App.RosterHelpers.CurrentStaff.Count - 1
                ' Excludes terminated staff, staff hidden on this site's clock list, and staff the
                ' parent form reports as already clocked.
                If Not App.RosterHelpers.CurrentStaff(intStaff).IsTerminated Then
                    If Not RosterRules2.StaffRosterHelpers.IsHiddenOnClockList(Cloud.Session.modSession.Username, App.RosterHelpers.CurrentStaff(intStaff)) Then
                        If Not frmAdminClock.ExtAlreadyClocked(App.RosterHelpers.CurrentStaff(intStaff).Code) Then
                            strName = App.RosterHelpers.CurrentStaff(intStaff).FullName(Not _comodFiles.LocOpts.ShowSurnameLast, False, False, False)
                            If App.RosterHelpers.CurrentStaff(intStaff).WasTerminatedBefore(ClockDate) Then
                                ' A leading asterisk marks staff whose termination falls before
                                ' the clocking date.
                                strName = "*" & strName
                            End If
                            AddComboItem(strName, App.RosterHelpers.CurrentStaff(intStaff).Code)
                            blnNoStaff = False
                        End If
                    End If
                End If
            Next
        Else
            Me.Text = "Edit Clock Times"
            lblStaff.Enabled = False
            DisableCombo()

            'Load in the staff member being edited
            strEditName = "*" & EditStaffCode
            ' IndexOf returns -1 when the code is missing, so the fallback label is kept.
            intStaffIndex = App.RosterHelpers.CurrentStaff.IndexOf(EditStaffCode, True)
            If intStaffIndex <> -1 Then
                strEditName = App.RosterHelpers.CurrentStaff(intStaffIndex).FullName(Not _comodFiles.LocOpts.ShowSurnameLast, False, False, False)
            End If
            AddComboItem(strEditName, EditStaffCode)
            blnNoStaff = False

            'Load in the times for this day and this staff member
            clsClockDayTimes = clsClockTimes.Days(DayIndex)
            ' Nothing is listed if this staff member has no entry for the day.
            intIndex = clsClockDayTimes.Entries.IndexOf(EditStaffCode)
            If intIndex <> -1 Then
                intLastTime = clsClockDayTimes.Entries(intIndex).ClockTimes.Count - 1
                For intTime = 0 To intLastTime
                    clsClock = clsClockDayTimes.Entries(intIndex).ClockTimes(intTime)
                    ' The shared role and department are set from each stored clock before
                    ' AddClockTime, because AddClockTime and clTag read them from there. A role
                    ' clears the department unless department prompting is on. A clock with no
                    ' department clears the department, and also clears the role when role
                    ' prompting is off.
                    If clsClock.ClockedIntoRole <> "" Then
                        RosterHelpers.SelectedRole = clsClock.ClockedIntoRole
                        If Not ClockOnHelpers.IsDeptPromptEnabled() Then
                            RosterHelpers.SelectedDepartment = ""
                        End If
                    End If
                    If clsClock.Department <> "" Then
                        RosterHelpers.SelectedDepartment = clsClock.Department
                    Else
                        If Not ClockOnHelpers.IsRolePromptEnabled() Then
                            RosterHelpers.SelectedRole = ""
                        End If
                        RosterHelpers.SelectedDepartment = ""
                    End If
                    ' The stored IsAdded flag becomes the row's altered flag. The GPS coordinates
                    ' are scaled by 100000 into whole numbers. For example, 151.20934 becomes
                    ' 15120934.
                    AddClockTime(clsClock.Time, clsClock.IsAdded, clsClock.IsClockIn, clsClock.LocID, clsClock.MobileManualLocation, clsClock.MobileTimeDiffMins, clsClock.IsMobile, clsClock.IsMobileManual, CLng(clsClock.GPSx * 100000), CLng(clsClock.GPSy * 100000), clsClock.OptAllow)
                    clsClock = Nothing
                Next
            End If
            clsClockDayTimes = Nothing
        End If

        ' With nothing to list, the user is told and the form closes. Otherwise the first combo
        ' entry is selected.
        If blnNoStaff Then
            MessageBoxCompat.ShowMessage(Me, "There are no staff available.", MsgBoxStyle.OkOnly, Nothing)
            Me.Close()
        Else
            SelectFirstComboItem()
        End If
    End Sub

    ''' <summary>
    ''' The selected combo key is the staff code. btnOK_Click converts it with CLng, so it must be
    ''' numeric.
    ''' </summary>
    Protected Overridable Function GetSelectedStaffCode() As String

        Return CStr(cboStaff.SelectedKey)

    End Function
    ''' <summary>
    ''' These overridable wrappers are the only places that touch cboStaff directly, so a derived
    ''' form can use a different staff picker.
    ''' </summary>
    Protected Overridable Sub SelectFirstComboItem()

        cboStaff.SelectFirstItem(False)

    End Sub
    Protected Overridable Sub DisableCombo()

        cboStaff.Enabled = False

    End Sub
    Protected Overridable Sub AddComboItem(ByVal Name As String, ByVal StaffCode As String)

        cboStaff.Add(Name, Name, StaffCode, False)

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Edit and Delete are enabled only while a row is selected.
    ''' </summary>
    Private Sub lvwTimes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvwTimes.SelectedIndexChanged

        If lvwTimes.SelectedItems.Count = 0 Then
            btnDelete.Enabled = False
            btnEdit.Enabled = False
        Else
            btnDelete.Enabled = True
            btnEdit.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Opens the time-entry dialog to add a time. It first sets up the shared role and department
    ''' according to whether the new time will be a clock-in or a clock-out. The dialog adds the
    ''' time back through ExtAddClockTime.
    ''' </summary>
    Private Sub btnCreate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreate.Click
        Dim frm As frmAdminClockEditTime
        Dim blnNotPrompted As Boolean
        Dim strMessage As String

        'Prompt for the role or department if needed
        blnNotPrompted = True
        If ClockOnHelpers.IsRolePromptEnabled() AndAlso ClockOnHelpers.IsDeptPromptEnabled() Then
            ' With both prompts on, the user is prompted when the list is empty or holds an odd
            ' number of rows. For example, counts of 0, 1 and 3 prompt, while a count of 2 clears
            ' both values.
            If lvwTimes.Items.Count Mod 2 <> 0 Or lvwTimes.Items.Count = 0 Then
                RosterHelpers.PromptForRoleAndDepartment(GetSelectedStaffCode())
                blnNotPrompted = False
            Else
                RosterHelpers.SelectedRole = ""
                RosterHelpers.SelectedDepartment = ""
            End If
        ElseIf ClockOnHelpers.IsRolePromptEnabled() Then
            If _comodFiles.GarviDex.Custom.PromptAtClockOutForRoleOrDept Then
                ' When the prompt comes at clock-out, it appears only for an odd non-zero count,
                ' when the new time would close an open clock-in. Counts of 0 and 2 just clear the
                ' role.
                If lvwTimes.Items.Count Mod 2 <> 0 And lvwTimes.Items.Count <> 0 Then
                    RosterHelpers.PromptForRoleAndDepartment(GetSelectedStaffCode())
                    blnNotPrompted = False
                Else
                    RosterHelpers.SelectedRole = ""
                End If
            Else
                If lvwTimes.Items.Count Mod 2 <> 0 Or lvwTimes.Items.Count = 0 Then
                    RosterHelpers.PromptForRoleAndDepartment(GetSelectedStaffCode())
                    blnNotPrompted = False
                Else
                    RosterHelpers.SelectedRole = ""
                End If
            End If
        Else
            RosterHelpers.SelectedRole = ""
        End If

        strMessage = ""
        ' The error is shown only if a prompt actually ran and the role or department could not be
        ' resolved. When no prompt ran, a failed resolve is ignored.
        If Not ClockOnHelpers.TryResolveClockOnRole(RosterHelpers.SelectedDepartment, RosterHelpers.SelectedRole, strMessage) AndAlso Not blnNotPrompted Then
            MessageBoxCompat.ShowMessage(Me, strMessage, MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        If AppSettings.ControlHelpers.CaptureInProgress Then
            frm = New frmNewLookClockTimesEditTime(DirectCast(CObj(Me), frmNewLookClockTimesEdit), False, Nothing, AdminClockingDate, GetSelectedStaffCode())
        Else
            frm = New frmAdminClockEditTime(Me, False, Nothing, AdminClockingDate, GetSelectedStaffCode())
        End If

        ' The dialog is modal, and it is disposed as soon as it closes.
        frm.ShowDialog(Me)
        frm.Dispose()

    End Sub
    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click

        DisplaySelectedTime()

    End Sub

    ''' <summary>
    ''' Deletes the selected row. Only times added here, carrying this location's ID, may be
    ''' deleted. The remaining rows are then rebuilt so clock-in and clock-out alternate correctly
    ''' again.
    ''' </summary>
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Dim clsTag As clTag

        If lvwTimes.SelectedItems.Count = 0 Then Exit Sub

        'Only added times at this location can be deleted
        clsTag = CType(lvwTimes.SelectedItems(0).Tag, clTag)
        If Not clsTag.IsAltered Then
            MessageBoxCompat.ShowMessage(Me, "Only added times can be deleted.", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If
        ' Times added on this form get App.RosterHelpers.ItemCount as their location ID in
        ' RebuildClockTimes. Rows from any other ID are protected.
        If clsTag.LocID <> App.RosterHelpers.ItemCount Then
            MessageBoxCompat.ShowMessage(Me, "Times from another location cannot be deleted.", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If
        clsTag = Nothing

        'Verify
        If MessageBoxCompat.ShowMessage(Me, My.Resources.Ret_VerifyDelete & lvwTimes.SelectedItems(0).Text & My.Resources.RetQuestionMark, MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, Nothing) <> System.Windows.Forms.DialogResult.Yes Then Exit Sub

        'Remove item
        lvwTimes.SelectedItems(0).Remove()
        RebuildClockTimes(Nothing)

    End Sub


    ''' <summary>
    ''' Entry point used by the time-entry dialog to add a new time. The list is rebuilt around it.
    ''' </summary>
    Public Sub ExtAddClockTime(ByVal ClockTime As clTime)
        AddClockTime(ClockTime)
    End Sub


    ''' <summary>
    ''' Entry point used by the time-entry dialog when editing. It needs a selected row, because it
    ''' removes that row before adding the edited time and rebuilding the list.
    ''' </summary>
    Public Sub ExtUpdateClockTime(ByVal ClockTime As clTime)
        lvwTimes.SelectedItems(0).Remove()
        AddClockTime(ClockTime)
    End Sub

    ''' <summary>
    ''' Appends one row for a time without sorting. The role and department columns and the tag take
    ''' their values from the shared RosterHelpers selection, not from parameters.
    ''' </summary>
    Private Sub AddClockTime(ByVal ClockTime As clTime, ByVal IsAltered As Boolean, ByVal IsClockIn As Boolean, ByVal LocID As Integer, ByVal MobileLocation As String, ByVal MobileTimeDiffMins As Integer, ByVal IsMobile As Boolean, ByVal IsMobileManual As Boolean, ByVal GPSxTimes100000 As Long, ByVal GPSyTimes100000 As Long, ByVal OptAllow As List(Of OptAllowance.Input))
        Dim obj As ListViewItem
        Dim location As String

        'Insert this time into the time listing
        obj = lvwTimes.Items.Add(ClockTime.ToString(True, False))
        obj.SubItems.Add(MobileLocation)

        If ClockOnHelpers.IsDeptPromptEnabled() AndAlso ClockOnHelpers.IsRolePromptEnabled() Then
            obj.SubItems.Add(RosterHelpers.SelectedDepartment)
            obj.SubItems.Add(RosterHelpers.SelectedRole)
        ElseIf ClockOnHelpers.IsDeptPromptEnabled() Then
            obj.SubItems.Add(RosterHelpers.SelectedDepartment)
            location = RosterHelpers.SelectedDepartment
        ElseIf ClockOnHelpers.IsRolePromptEnabled() Then
            obj.SubItems.Add(RosterHelpers.SelectedRole)
            location = RosterHelpers.SelectedRole
        End If

        'Set colours
        obj.ForeColor = Color.White
        ' Colours: blue for added times, green for clock-ins, red for clock-outs.
        If IsAltered Then
            obj.BackColor = Color.Blue
        ElseIf IsClockIn Then
            obj.BackColor = Color.Green
        Else
            obj.BackColor = Color.Red
        End If

        'Keep the details of this time with the item
        obj.Tag = New clTag(ClockTime, IsAltered, IsClockIn, LocID, RosterHelpers.SelectedDepartment, RosterHelpers.SelectedRole, GPSxTimes100000, GPSyTimes100000, MobileLocation, MobileTimeDiffMins, IsMobile, IsMobileManual, OptAllow)

    End Sub

    ''' <summary>
    ''' Adds a single time by rebuilding the list with it included, not by appending a row.
    ''' </summary>
    Private Sub AddClockTime(ByVal ClockTime As clTime)
        RebuildClockTimes(ClockTime)
    End Sub

    ''' <summary>
    ''' Rebuilds the list from the current rows plus an optional new time. It sorts the times and
    ''' decides whether the first one is a clock-in or a clock-out that closes a shift from the
    ''' previous day. It fills in roles and departments for added times and then adds the rows
    ''' again, alternating in and out. After it runs, the shared role and department hold the values
    ''' of the last row added.
    ''' </summary>
    Private Sub RebuildClockTimes(Optional ByVal NewTime As clTime = Nothing)
        Dim blnFirstClockIn As Boolean
        Dim clEntry As clClockTimes.clEntry
        Dim dtPrevDay As Date
        Dim clsClockTimes As clClockTimes
        Dim dtLastClock As Date
        Dim clLastTime As clTime
        Dim blnLastClockIn As Boolean
        Dim blnWithinWindow As Boolean
        Dim dtLastClockTime As Date
        Dim intItem As Integer
        Dim clsTag As clTag
        Dim strRole As String
        Dim lcExternalClockTimes As ClockTimes
        Dim clsExternalClockTimes As clClockTimes
        Dim blnClockIn As Boolean
        Dim intIndex As Integer
        Dim intTime As Integer
        Dim clsClock As clClockTimes.clClock
        Dim dtFirstClock As Date

        blnFirstClockIn = True
        clEntry = New clClockTimes.clEntry

        'Rebuild the entry from the listed times
        For intItem = 0 To lvwTimes.Items.Count - 1
            clsTag = CType(lvwTimes.Items(intItem).Tag, clTag)
            clsClock = New clClockTimes.clClock(clsTag.Time, clsTag.SelectedDept, False, clsTag.IsAltered, clsTag.LocID, clsTag.SelectedRole, clsTag.OptAllow)
            ' The stored coordinates are divided by 100000 to get back the original decimal
            ' values.
            clsClock.GPSx = clsTag.GPSxTimes100000 / 100000
            clsClock.GPSy = clsTag.GPSyTimes100000 / 100000
            clsClock.MobileManualLocation = clsTag.MobileManualLocation
            clsClock.MobileTimeDiffMins = clsTag.MobileTimeDiffMins
            clsClock.IsMobile = clsTag.IsMobile
            clsClock.IsMobileManual = clsTag.IsMobileManual
            clEntry.ClockTimes.Add(clsClock)
            clsClock = Nothing
            clsTag = Nothing
        Next

        'Add the new time
        If NewTime IsNot Nothing Then
            ' The new time's role gets a leading asterisk to mark it as just added. The restore
            ' loop below strips the asterisk or replaces the role. An empty role stays empty.
            strRole = "*" & RosterHelpers.SelectedRole
            If RosterHelpers.SelectedRole = "" Then
                strRole = ""
            End If
            ' A new time is marked as added and gets App.RosterHelpers.ItemCount as its location
            ' ID. The edit and delete checks compare against that same value.
            clEntry.ClockTimes.Add(New clClockTimes.clClock(NewTime, RosterHelpers.SelectedDepartment, False, True, App.RosterHelpers.ItemCount, strRole, Nothing))
        End If
        ' The times must be sorted before the in/out pattern below is applied, because that
        ' pattern depends on position.
        clEntry.SortClockTimes()

        'Read in the previous day's clocks
        dtPrevDay = AdminClockingDate.AddDays(-1)
        ' The previous day's clocks, merged with the external location when that option is on, are
        ' used to decide how the day's first time should be treated.
        clsClockTimes = _comodSerialise.ReadLocalClockFile(Cloud.Session.modSession.Username, dtPrevDay, True, App.RosterHelpers.ItemCount, False, False)
        If _comodFiles.GarviDex.ReadClockTimesFromExternalLocation Then
            lcExternalClockTimes = Nothing
            ClockTimeUtilsv2_0.modAPIClockTimev2_0.Read(Nothing, _comodFiles.GarviDex.ExternalClockFileUsername, dtPrevDay, dtPrevDay, Nothing, lcExternalClockTimes, True, False)
            clsExternalClockTimes = ClockTimeUtilsv2_0.modAPIClockTimev2_0.ConvertToclClockTimesForPrinting(lcExternalClockTimes, dtPrevDay)
            clsClockTimes = _comodMain.MergeClockTimes(App.RosterHelpers.CurrentStaff, clsClockTimes, clsExternalClockTimes)
        End If

        'Is the first time a clock out from the previous day
        dtLastClock = Now
        clLastTime = New clTime
        blnLastClockIn = False
        blnWithinWindow = ClockPromptHelpers.ClockPromptUtilities.IsWithinClockWindow(True, GetSelectedStaffCode(), dtPrevDay, blnLastClockIn, clLastTime, dtLastClock)
        ClockPromptHelpers.ClockPromptUtilities.IsWithinClockWindow(True, strEditStaffCode, AdminClockingDate, False, Nothing, Date.MinValue)
        ' The last clock is built from the date of dtLastClock and the hour and minute of
        ' clLastTime, with seconds set to zero.
        dtLastClockTime = New Date(dtLastClock.Year, dtLastClock.Month, dtLastClock.Day, clLastTime.Hour, clLastTime.Minute, 0)
        dtFirstClock = Nothing
        If clEntry.ClockTimes.Count > 0 Then
            ' Mod 24 wraps hours past 23 onto the clocking date. For example, a time of 25:30
            ' becomes 01:30.
            dtFirstClock = New Date(AdminClockingDate.Year, AdminClockingDate.Month, AdminClockingDate.Day, clEntry.ClockTimes(0).Time.Hour Mod 24, clEntry.ClockTimes(0).Time.Minute, 0)
        End If
        If clEntry.ClockTimes.Count > 0 Then
            ' A setting of 0 falls back to 14 hours. For example, a last clock at 22:00 plus 14
            ' hours gives 12:00 the next day, which is later than a first clock at 06:00. So if
            ' the staff member is within the clock window, the 06:00 time becomes a clock-out.
            If dtLastClockTime.AddHours(If(_comodFiles.GarviDex.AssumeClockOffAfterHours = 0, 14, _comodFiles.GarviDex.AssumeClockOffAfterHours)) > dtFirstClock Then
                If blnWithinWindow Then
                    blnFirstClockIn = False
                End If
            End If
        End If

        ' Every row is removed and added again from clEntry. If there are no times, the list is
        ' left empty.
        lvwTimes.Items.Clear()
        If clEntry.ClockTimes.Count <= 0 Then Exit Sub

        blnClockIn = blnFirstClockIn

        'Restore the roles and departments of added times
        If ClockOnHelpers.IsRolePromptEnabled() Or ClockOnHelpers.IsDeptPromptEnabled() Then
            For intIndex = 0 To clEntry.ClockTimes.Count - 1
                ' Only roles with the asterisk, meaning newly added times, are changed. Positions
                ' 1, 3, 5 and so on (zero-based) are treated as clock-outs. The others are
                ' clock-ins.
                If Strings.Left(clEntry.ClockTimes(intIndex).ClockedIntoRole, 1) = "*" Then
                    If (intIndex + 1) Mod 2 = 0 Then
                        'Clock out
                        If ClockOnHelpers.IsRolePromptEnabled() AndAlso Not _comodFiles.GarviDex.Custom.PromptAtClockOutForRoleOrDept Then
                            ' Unless the role is chosen at clock-out, a clock-out takes the role
                            ' of the clock-in before it. Otherwise it keeps its own role with the
                            ' asterisk removed.
                            clEntry.ClockTimes(intIndex).ClockedIntoRole = clEntry.ClockTimes(intIndex - 1).ClockedIntoRole
                        ElseIf ClockOnHelpers.IsRolePromptEnabled() Then
                            clEntry.ClockTimes(intIndex).ClockedIntoRole = Mid(clEntry.ClockTimes(intIndex).ClockedIntoRole, 2)
                        End If
                        clEntry.ClockTimes(intIndex).Department = clEntry.ClockTimes(intIndex - 1).Department
                    Else
                        'Clock in
                        If intIndex = 0 Or intIndex = clEntry.ClockTimes.Count - 1 Then
                            clEntry.ClockTimes(intIndex).ClockedIntoRole = Mid(clEntry.ClockTimes(intIndex).ClockedIntoRole, 2)
                        ElseIf intIndex < clEntry.ClockTimes.Count - 1 Then
                            clEntry.ClockTimes(intIndex).ClockedIntoRole = clEntry.ClockTimes(intIndex + 1).ClockedIntoRole
                        End If
                    End If
                End If

                ' With department prompting on, clock-outs copy the department of the time before
                ' them, and middle clock-ins copy the department of the time after them.
                If ClockOnHelpers.IsDeptPromptEnabled() Then
                    If (intIndex + 1) Mod 2 = 0 Then
                        clEntry.ClockTimes(intIndex).Department = clEntry.ClockTimes(intIndex - 1).Department
                    ElseIf intIndex = 0 Or intIndex = clEntry.ClockTimes.Count - 1 Then
                        clEntry.ClockTimes(intIndex).Department = clEntry.ClockTimes(intIndex).Department
                    ElseIf intIndex < clEntry.ClockTimes.Count - 1 Then
                        clEntry.ClockTimes(intIndex).Department = clEntry.ClockTimes(intIndex + 1).Department
                    End If
                End If
            Next
        End If

        'Set the current role and department
        If ClockOnHelpers.IsRolePromptEnabled() AndAlso ClockOnHelpers.IsDeptPromptEnabled() Then
            RosterHelpers.SelectedRole = clEntry.ClockTimes(0).ClockedIntoRole
            RosterHelpers.SelectedDepartment = clEntry.ClockTimes(0).Department
        ElseIf ClockOnHelpers.IsRolePromptEnabled() Then
            RosterHelpers.SelectedRole = clEntry.ClockTimes(0).ClockedIntoRole
            If Not ClockOnHelpers.IsDeptPromptEnabled() Then
                RosterHelpers.SelectedDepartment = ""
            End If
        ElseIf ClockOnHelpers.IsDeptPromptEnabled() Then
            If Not ClockOnHelpers.IsRolePromptEnabled() Then
                RosterHelpers.SelectedRole = ""
            End If
            RosterHelpers.SelectedDepartment = clEntry.ClockTimes(0).Department
        Else
            RosterHelpers.SelectedRole = ""
            RosterHelpers.SelectedDepartment = ""
        End If

        'Add the first time
        clsClock = clEntry.ClockTimes(0)
        AddClockTime(clsClock.Time, clsClock.IsAdded, blnClockIn, clsClock.LocID, clsClock.MobileManualLocation, clsClock.MobileTimeDiffMins, clsClock.IsMobile, clsClock.IsMobileManual, CLng(clsClock.GPSx * 100000), CLng(clsClock.GPSy * 100000), clsClock.OptAllow)
        clsClock = Nothing

        'Add the remaining times, alternating clock in and out
        For intTime = 1 To clEntry.ClockTimes.Count - 1
            ' Times alternate between in and out. However, a gap between neighbouring times larger
            ' than the hour threshold times 60 (14 times 60 gives 840 when the setting is 0)
            ' starts a new shift, so the later time is forced to be a clock-in.
            blnClockIn = Not blnClockIn
            If clEntry.ClockTimes(intTime).Time - clEntry.ClockTimes(intTime - 1).Time > IIf(_comodFiles.GarviDex.AssumeClockOffAfterHours = 0, 14, _comodFiles.GarviDex.AssumeClockOffAfterHours) * 60 Then
                blnClockIn = True
            End If
            clEntry.ClockTimes(intTime).IsClockIn = blnClockIn

            If ClockOnHelpers.IsRolePromptEnabled() Then
                RosterHelpers.SelectedRole = clEntry.ClockTimes(intTime).ClockedIntoRole
                ' Unless the role is chosen at clock-out, a clock-out row shows the role of the
                ' row before it. For departments, a clock-out always shows the previous row's
                ' department.
                If Not blnClockIn AndAlso Not _comodFiles.GarviDex.Custom.PromptAtClockOutForRoleOrDept Then
                    RosterHelpers.SelectedRole = clEntry.ClockTimes(intTime - 1).ClockedIntoRole
                End If
            ElseIf ClockOnHelpers.IsDeptPromptEnabled() Then
                RosterHelpers.SelectedDepartment = clEntry.ClockTimes(intTime).Department
                If Not blnClockIn Then
                    RosterHelpers.SelectedDepartment = clEntry.ClockTimes(intTime - 1).Department
                End If
            Else
                RosterHelpers.SelectedDepartment = ""
                RosterHelpers.SelectedRole = ""
            End If

            clsClock = clEntry.ClockTimes(intTime)
            AddClockTime(clsClock.Time, clsClock.IsAdded, clsClock.IsClockIn, clsClock.LocID, clsClock.MobileManualLocation, clsClock.MobileTimeDiffMins, clsClock.IsMobile, clsClock.IsMobileManual, CLng(clsClock.GPSx * 100000), CLng(clsClock.GPSy * 100000), clsClock.OptAllow)
            clsClock = Nothing
        Next

    End Sub

    ''' <summary>
    ''' Saves the listed times. It reads the whole week containing the day, replaces this staff
    ''' member's times for the day with the rows in the list, and writes the week back before
    ''' closing.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim lcPrevClockTimes As ClockTimes
        Dim lcClockTimes As ClockTimes
        Dim dtFileStart As Date
        Dim clEntry As ClockTimes.Entry
        Dim intIndex As Integer
        Dim clsTag As clTag
        Dim clTime As ClockTimes.ClockTime

        'Get editing time
        If lvwTimes.Items.Count = 0 Then
            MessageBoxCompat.ShowMessage(Me, My.Resources.NoClockTimesDay, MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If
        lcPrevClockTimes = Nothing
        lcClockTimes = Nothing

        dtFileStart = CDate(_comodMain.GetClockFileName(AdminClockingDate, False))

        'Read times for the week
        ClockTimeUtilsv2_0.modAPIClockTimev2_0.Read(Me, Cloud.Session.modSession.Username, dtFileStart, dtFileStart.AddDays(6), lcPrevClockTimes, lcClockTimes, False, False)

        'Replace the times of this staff member for the day
        clEntry = StaffEntryLookup.EntryLookupModule.FindOrAddEntry(lcClockTimes.Days(AdminClockingDate), CLng(GetSelectedStaffCode()))
        clEntry.Times = New APIIDList(Of ClockTimes.ClockTime)
        For intIndex = 0 To lvwTimes.Items.Count - 1
            clsTag = CType(lvwTimes.Items(intIndex).Tag, clTag)
            clTime = New ClockTimes.ClockTime
            clTime.ClockedIntoRole = clsTag.SelectedRole
            clTime.Department = clsTag.SelectedDept
            clTime.GPSxTimes100000 = clsTag.GPSxTimes100000
            clTime.GPSyTimes100000 = clsTag.GPSyTimes100000
            clTime.IsAdded = clsTag.IsAltered
            clTime.IsClockIn = clsTag.IsClockIn
            clTime.IsMobile = clsTag.IsMobile
            clTime.IsMobileManual = clsTag.IsMobileManual
            clTime.LocID = clsTag.LocID
            clTime.MobileManualLocation = clsTag.MobileManualLocation
            clTime.MobileTimeDiffMins = clsTag.MobileTimeDiffMins
            ' The row's time of day is turned into a full date on the clocking date.
            clTime.Time = clsTag.Time.ToDate(AdminClockingDate, False)
            clTime.Opt = clsTag.OptAllow
            clEntry.Times.Add(clTime)
            clsTag = Nothing
        Next

        'Save the times
        ClockTimeUtilsv2_0.modAPIClockTimev2_0.Write(Me, Cloud.Session.modSession.Username, dtFileStart, False, lcPrevClockTimes, lcClockTimes, True, False, "")

        Me.Close()

    End Sub

    ''' <summary>
    ''' F1 starts the video help. Marking the key as handled stops any other processing of it.
    ''' </summary>
    Private Sub frmAdminClockEdit_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode

            Case Keys.F1
                e.Handled = True


                _comodMain.StartVideoAssist()

        End Select
    End Sub

    ''' <summary>
    ''' Clears the shared role and department so a leftover selection does not seed the next added
    ''' time. It then skins the form and fits it to the screen when not in the designer.
    ''' </summary>
    Private Sub frmAdminClockEdit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim frmUs As Form

        RosterHelpers.SelectedRole = ""
        RosterHelpers.SelectedDepartment = ""

        If Not ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
            frmUs = Me

            Helpers2.SkinModule.SkinFormAndFitScreen(frmUs, True)
        End If
    End Sub

#Region "Protected Event Handlers"
    ''' <summary>
    ''' Changing the staff member clears the shared role and department chosen for the previous
    ''' person.
    ''' </summary>
    Protected Sub cboStaff_SelectedIndexChanged(ByVal sender As Object) Handles cboStaff.SelectedIndexChanged
        RosterHelpers.SelectedRole = ""
        RosterHelpers.SelectedDepartment = ""
    End Sub
    Private Sub lvwTimes_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvwTimes.DoubleClick

        If lvwTimes.SelectedItems.Count <> 0 Then
            DisplaySelectedTime()
        End If

    End Sub
#End Region

#Region "Protected Method"

    ''' <summary>
    ''' Opens the time-entry dialog for the selected row. The same rules as delete apply: only added
    ''' times from this location can be edited. The dialog sends the changed time back through
    ''' ExtUpdateClockTime.
    ''' </summary>
    Private Sub DisplaySelectedTime()
        Dim clsTag As clTag
        Dim frm As frmAdminClockEditTime

        If lvwTimes.SelectedItems.Count = 0 Then Exit Sub

        'Only added times at this location can be edited
        clsTag = CType(lvwTimes.SelectedItems(0).Tag, clTag)
        If Not clsTag.IsAltered Then
            MessageBoxCompat.ShowMessage(Me, "Only added times can be edited.", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If
        If clsTag.LocID <> App.RosterHelpers.ItemCount Then
            MessageBoxCompat.ShowMessage(Me, "Times from another location cannot be edited.", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        ' The shared role is set to the row's role so the dialog starts from it.
        RosterHelpers.SelectedRole = clsTag.SelectedRole
        If AppSettings.ControlHelpers.CaptureInProgress Then
            frm = New frmNewLookClockTimesEditTime(DirectCast(CObj(Me), frmNewLookClockTimesEdit), True, clsTag.Time, AdminClockingDate, GetSelectedStaffCode())
        Else
            frm = New frmAdminClockEditTime(Me, True, clsTag.Time, AdminClockingDate, GetSelectedStaffCode())
        End If
        frm.ShowDialog(Me)
        frm.Dispose()
        clsTag = Nothing

    End Sub
#End Region

    ''' <summary>
    ''' Holds the full details of one listed time, so the list can be rebuilt and saved without
    ''' reading the displayed text.
    ''' </summary>
    Private Class clTag
        Public Time As clTime
        Public IsAltered As Boolean
        Public IsClockIn As Boolean
        Public LocID As Integer
        ''' <summary>
        ''' GPS coordinates are stored times 100000 as whole numbers and divided back when rebuilt.
        ''' </summary>
        Public GPSxTimes100000 As Long
        Public GPSyTimes100000 As Long
        Public MobileManualLocation As String
        Public MobileTimeDiffMins As Integer
        Public IsMobile As Boolean
        Public IsMobileManual As Boolean
        Public SelectedRole As String = ""
        Public SelectedDept As String = ""
        Public OptAllow As List(Of OptAllowance.Input)

        ''' <summary>
        ''' The time is copied into a new clTime, and the allowance list is cloned, so later changes
        ''' to the caller's objects do not change the tag. Department is kept only when department
        ''' prompting is on, and role only when role prompting is on. Any value not kept stays
        ''' empty.
        ''' </summary>
        Public Sub New(ByVal Time As clTime, ByVal IsAltered As Boolean, ByVal IsClockIn As Boolean, ByVal LocID As Integer, ByVal ChosenDept As String, ByVal ChosenRole As String, ByVal GPSxTimes100000 As Long, ByVal GPSyTimes100000 As Long, ByVal MobileManualLocation As String, ByVal MobileTimeDiffMins As Integer, ByVal IsMobile As Boolean, ByVal IsMobileManual As Boolean, ByVal OptAllowList As List(Of OptAllowance.Input))
            Me.Time = New clTime(Time)
            Me.IsAltered = IsAltered
            Me.IsClockIn = IsClockIn
            Me.LocID = LocID
            Me.GPSxTimes100000 = GPSxTimes100000
            Me.GPSyTimes100000 = GPSyTimes100000
            Me.MobileManualLocation = MobileManualLocation
            Me.MobileTimeDiffMins = MobileTimeDiffMins
            Me.IsMobile = IsMobile
            Me.IsMobileManual = IsMobileManual
            If ClockOnHelpers.IsDeptPromptEnabled() Then
                SelectedDept = ChosenDept
                If Not ClockOnHelpers.IsRolePromptEnabled() Then
                    SelectedRole = ""
                End If
            End If
            If ClockOnHelpers.IsRolePromptEnabled() Then
                SelectedRole = ChosenRole
                If Not ClockOnHelpers.IsDeptPromptEnabled() Then
                    SelectedDept = ""
                End If
            End If
            If OptAllowList IsNot Nothing Then
                OptAllow = _comodMain.BridatoAPIClone(Of List(Of OptAllowance.Input))(OptAllowList)
            End If
        End Sub
    End Class

End Class
End Namespace
