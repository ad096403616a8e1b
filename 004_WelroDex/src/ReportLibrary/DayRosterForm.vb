' Shows a dialog where the user picks one source roster entry, up to fourteen destination days and
' a set of departments, then passes those choices to the parent form through IRosterCopier and
' closes. The constructor stores the mode flags, the parent callback, the confirmed-days object,
' the preselected departments and an optional start date. Form_Load then runs SetupTransferEvents
' before LoadRosterData fills the source list, the department checklist and the day boxes. The
' mode flags are tested in a fixed order: add-to-existing, then check-doublement, then
' copy-from-all-departments, then plain dates. The first true flag decides what the source list
' holds and how btnOK_Click works out the roster date. Days reported as confirmed stay unchecked,
' whichever button the user presses.
Imports WelroDex

Namespace ReportLibrary
Friend Class DayRosterForm

#Region " Declarations "

    ''' <summary>
    ''' The parent form implements this interface. btnOK_Click makes exactly one call to it and then
    ''' closes the dialog.
    ''' </summary>
    Public Interface IRosterCopier
        ''' <summary>
        ''' As called from btnOK_Click, the arguments are filled as follows. intSelectedRosterDay
        ''' gets the one-based list position, strCopyFromDept gets the selected item's text, and
        ''' blnCopyDuplicateShifts gets the copy-from-all-departments flag. bln gets the fourteen
        ''' day checks, and lstSelectedDates gets the department names.
        ''' </summary>
        Sub ExtCopyFromDifferent(ByVal frmPrev As Form, _
            ByVal blnAddToExisting As Boolean, _
            ByVal intSelectedRosterDay As Integer, _
            ByVal blnCheckDoublement As Boolean, _
            ByVal strCopyFromDept As String, _
            ByVal blnCopyDuplicateShifts As Boolean, _
            ByVal dtRosterDate As Date, _
            ByVal bln() As Boolean, ByVal lstSelectedDates As List(Of String), _
            ByVal blnCopyNames As Boolean)
    End Interface

    ' Form consumer interface:
    Private mParentFormInterface As IRosterCopier

    ''' <summary>
    ''' These two flags, together with mblnCopyFromAllDepartments, pick the dialog mode. If more
    ''' than one is True, the earliest in the If chains wins.
    ''' </summary>
    Private mblnAddToExisting As Boolean
    Private mblnCheckDoublement As Boolean

    ' Days already confirmed on the parent form
    Private mobjParentFormConfirmedDates As clSubmitted

    ' Copy From Different (bln)
    Private mblnCopyFromAllDepartments As Boolean = False

    ' Departments to check in the department list
    Public _selectedDeptNames As List(Of String)

    ' Starting date
    Public _startDate As Date?

#End Region

#Region " Constructors" ' ..................................................

    ''' <summary>
    ''' This constructor only builds the controls. It leaves the flags False and the callback and
    ''' confirmed-days object unset.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' In copy-from-all-departments mode, dtStartDate must have a value, because LoadRosterData
    ''' reads _startDate.Value. lstSelectedDepts must be non-null whenever departments exist.
    ''' </summary>
    Public Sub New(ByVal aiCopyDay As IRosterCopier, _
                   ByVal blnAddToExisting As Boolean, _
                   ByVal blnCheckDoublement As Boolean, _
                   ByVal blnCopyFromAllDepartments As Boolean, _
                   ByVal lstSelectedDepts As List(Of String), _
                   ByVal cdDaysConfirmed As clSubmitted, _
                   Optional ByVal dtStartDate As Date? = Nothing)

        InitializeComponent()

        mblnAddToExisting = blnAddToExisting
        mblnCheckDoublement = blnCheckDoublement
        mParentFormInterface = aiCopyDay
        mblnCopyFromAllDepartments = blnCopyFromAllDepartments
        mobjParentFormConfirmedDates = cdDaysConfirmed
        ' The caller's list object is kept by reference and only read here.
        _selectedDeptNames = lstSelectedDepts
        _startDate = dtStartDate

    End Sub

#End Region

#Region " Form Interface" ' ................................................

    ''' <summary>
    ''' This hook does nothing in the base class. Form_Load calls it before LoadRosterData, so any
    ''' wiring done in an override is in place before the controls are filled.
    ''' </summary>
    Public Overridable Sub SetupTransferEvents()
        ' Handled by Implementing Class.
    End Sub

    Public Sub LoadRosterData()

        Dim intWeekCount, intRosterIdx As Integer
        Dim lstTemplates As List(Of String)
        Dim intTemplateIdx As Integer
        Dim dtStartDate As Date
        Dim lstDates As List(Of String)
        Dim intDateIdx As Integer
        Dim strDate As String
        Dim intDptIdx As Integer
        Dim strDptname As String
        Dim intItemIdx As Integer
        Dim intDayIndex As Integer
        Dim chkDay As CheckBox

        chkCopyNames.Text = ""

        ' The caption and group title follow the same flag precedence as the list fill below. When
        ' no flag is set, the designer texts stay as they are.
        If mblnAddToExisting Then
            Me.Text = ""
            grpList.Text = ""
        ElseIf mblnCheckDoublement Then
            Me.Text = ""
            grpList.Text = ""
        ElseIf mblnCopyFromAllDepartments Then
            Me.Text = ""
            grpList.Text = "Select Roster"
        End If

        '-----------------------------
        ' Fill up Source List box.
        '-----------------------------
        If mblnAddToExisting Then
            ' Each item is a prefix chosen by FortnightlyRoster followed by the week number 1 to
            ' WeekCount. btnOK_Click sends SelectedIndex + 1, so the first item maps to week 1. A
            ' WeekCount of 0 adds nothing, and OK then stops at the selection check.
            intWeekCount = _comodFiles.SiteSettings.RotatingRosters.WeekCount
            For intRosterIdx = 1 To intWeekCount
                lstRosters.Items.Add(IIf(_comodFiles.GarviDex.FortnightlyRoster, "", "") & intRosterIdx.ToString())
            Next
        ElseIf mblnCheckDoublement Then
            ' Template names are added in the order the helper returns them. For this mode,
            ' btnOK_Click uses the default roster date rather than parsing the item.
            lstTemplates = App.RosterHelpers.GetTemplateNames(Me, True)
            For intTemplateIdx = 0 To lstTemplates.Count - 1
                lstRosters.Items.Add(lstTemplates(intTemplateIdx))
            Next
        ElseIf mblnCopyFromAllDepartments Then
            ' The list holds a single entry: the start date turned into text with CStr.
            ' btnOK_Click turns it back with CDate, so both conversions use the same culture.
            dtStartDate = _startDate.Value
            lstDates = New List(Of String)
            lstDates.Add(CStr(dtStartDate.Date))
            lstRosters.Items.Clear()
            For intDateIdx = 0 To lstDates.Count - 1
                strDate = lstDates(intDateIdx)
                lstRosters.Items.Add(strDate)
            Next
            ' The list group is hidden and the days group moves into its place. The form shrinks
            ' by the list's width, and the only item is preselected so OK passes its selection
            ' check.
            grpDays.Left = grpList.Left
            grpList.Visible = False
            lstRosters.SelectedIndex = 0
            ' Adjust width
            Me.Width = Me.Width - grpList.Width
        Else
            ' btnOK_Click applies CDate to the selected item in this mode, so every entry the
            ' helper loads must parse as a date.
            App.RosterHelpers.LoadRosterDatesIntoList(Me, lstRosters, True)
        End If

        ' Loop through every department in list
        cboDept.Items.Clear()
        For intDptIdx = 0 To _comodFiles.GarviDex.Departments.Count - 1
            strDptname = _comodFiles.GarviDex.Departments(intDptIdx).Name
            ' A department is skipped only when restriction is on, the user is not a system
            ' engineer, and the user has a non-empty accessible list that lacks the name. An empty
            ' accessible list shows every department.
            If _comodFiles.Access.RestrictDepartments Then
                If Not _comodFiles.Access.IsSystemEngineer Then
                    If _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Count <> 0 Then
                        If Not _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Contains(strDptname) Then
                            Continue For
                        End If
                    End If
                End If
            End If
            cboDept.Items.Add(_comodFiles.GarviDex.Departments(intDptIdx).Name)
        Next

        ' With no departments at all, the department controls are hidden. Otherwise each shown
        ' name found in _selectedDeptNames is pre-checked, using List.Contains, which is
        ' case-sensitive.
        If _comodFiles.GarviDex.Departments.Count = 0 Then
            grpDays.Text = ""
            lblDept.Visible = False
            cboDept.Visible = False
        Else
            For intItemIdx = 0 To cboDept.Items.Count - 1
                If _selectedDeptNames.Contains(CStr(cboDept.Items(intItemIdx))) Then
                    cboDept.SetItemChecked(intItemIdx, True)
                End If
            Next
        End If

        ' Name the day selectors and lock the confirmed days
        For intDayIndex = 0 To 13
            ' The group must contain check boxes named chkDay_0 to chkDay_13. Index Mod 7 gives
            ' the weekday, counted from StartingWeekDayIndex; for example, index 9 gets the same
            ' weekday name as index 2, plus the second-week suffix.
            chkDay = DirectCast(grpDays.Controls("chkDay_" + CType(intDayIndex, String)), CheckBox)
            chkDay.Text = _comodMain.GetWeekdayNameFromIndex(intDayIndex Mod 7, _comodFiles.GarviDex.StartingWeekDayIndex, False) & IIf(intDayIndex > 6, "", "")
            ' A confirmed day is unchecked and disabled so it cannot be picked as a destination.
            ' On a non-fortnightly roster, boxes 7 to 13 are hidden.
            If mobjParentFormConfirmedDates.DayIsConfirmed(intDayIndex) Then
                chkDay.Checked = False
                chkDay.Enabled = False
            End If
            If Not _comodFiles.GarviDex.FortnightlyRoster Then
                If intDayIndex > 6 Then
                    chkDay.Visible = False
                End If
            End If
        Next
    End Sub

#End Region

#Region " Form Event Handlers" ' .....................................

    Private Sub btnSelectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
        ' Toggle Checks for Day Controls, to True
        ToggleDayControls(True)
    End Sub

    Private Sub btnClearAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClearAll.Click
        ' Toggle Checks for Day Controls, to False
        ToggleDayControls(False)
    End Sub

    ''' <summary>
    ''' A box is set to blnValue only if the roster is fortnightly or its index is 0 to 6; confirmed
    ''' days are then forced off. On a weekly roster, Select All checks boxes 0 to 6 and clears
    ''' boxes 7 to 13.
    ''' </summary>
    Private Sub ToggleDayControls(ByVal blnValue As Boolean)
        Dim i0Days As Integer, chkDaySelector As CheckBox
        For i0Days = 0 To 13
            chkDaySelector = DirectCast(grpDays.Controls("chkDay_" + CType(i0Days, String)), CheckBox)
            chkDaySelector.Checked = blnValue AndAlso (_comodFiles.GarviDex.FortnightlyRoster OrElse i0Days <= 6)

            If mobjParentFormConfirmedDates.DayIsConfirmed(i0Days) Then
                chkDaySelector.Checked = False
            End If

        Next i0Days
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim strDayName As String
        Dim intSelectedDayCount As Integer
        Dim lstDepartments As List(Of String)
        Dim strDepartments As String
        Dim intDptIdx As Integer
        Dim blnCopyDestDays() As Boolean
        Dim dtRosterDate As Date
        Dim drControl As System.Windows.Forms.CheckBox
        Dim i0DayLooper As Integer

        ' First check if the user selected a roster
        If lstRosters.SelectedIndex = -1 Then
            ' If no source entry is selected, the dialog warns the user and stays open without
            ' calling the parent.
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        ' Count the days the user designated
        intSelectedDayCount = 0
        ' strDayName ends up holding the text of the highest checked box. It is shown only when
        ' exactly one box is checked, so it is then that day's name.
        strDayName = ""
        For i0DayLooper = 0 To 13
            drControl = DirectCast(grpDays.Controls("chkDay_" + CType(i0DayLooper, String)), System.Windows.Forms.CheckBox)
            If drControl.Checked Then
                strDayName = drControl.Text
                intSelectedDayCount = intSelectedDayCount + 1
            End If
        Next

        If intSelectedDayCount = 0 Then
            ' Warn the user
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        ' Collect the departments, all of them if none are checked
        lstDepartments = New List(Of String)
        ' If no department is checked, every listed department is sent. The list only holds
        ' departments that passed the access filter.
        If cboDept.CheckedItems.Count = 0 Then
            For intDptIdx = 0 To cboDept.Items.Count - 1
                lstDepartments.Add(CStr(cboDept.Items(intDptIdx)))
            Next
        Else
            For intDptIdx = 0 To cboDept.CheckedItems.Count - 1
                lstDepartments.Add(CStr(cboDept.CheckedItems(intDptIdx)))
            Next
        End If

        ' The wording of the confirmation follows three cases: department names are included when
        ' departments are per end-of-day or some are checked; otherwise, day-only wording is used
        ' when departments exist, or the last branch when there are none. DefaultButton2 makes
        ' Cancel the default, and Cancel returns without copying.
        If _comodFiles.GarviDex.EndOfDayByDepartment OrElse cboDept.CheckedItems.Count <> 0 Then
            strDepartments = ""
            For intDptIdx = 0 To lstDepartments.Count - 1
                If strDepartments <> "" Then
                    strDepartments = strDepartments & ""
                End If
                strDepartments &= lstDepartments(intDptIdx)
            Next
            If intSelectedDayCount = 1 Then
                If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "" & strDepartments & "" & strDayName & "" & strDepartments & "" & strDayName & "", MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Cancel Then Exit Sub
            Else
                If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "" & strDepartments & "" & strDepartments & "", MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Cancel Then Exit Sub
            End If
        ElseIf _comodFiles.GarviDex.Departments.Count <> 0 Then
            If intSelectedDayCount = 1 Then
                If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "" & strDayName & "" & strDayName & "", MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Cancel Then Exit Sub
            Else
                If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Cancel Then Exit Sub
            End If
        Else
            If intSelectedDayCount = 1 Then
                If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "" & strDayName & "" & strDayName & "", MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Cancel Then Exit Sub
            Else
                If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Cancel Then Exit Sub
            End If
        End If

        ' Create storage for the destination days
        ReDim blnCopyDestDays(13)
        ' Every index from 0 to 13 is recorded, including hidden boxes. On a weekly roster,
        ' ToggleDayControls leaves those hidden boxes cleared.
        For i0DayLooper = 0 To 13
            drControl = DirectCast(grpDays.Controls("chkDay_" + CType(i0DayLooper, String)), System.Windows.Forms.CheckBox)
            blnCopyDestDays(i0DayLooper) = drControl.Checked
        Next

        ' The helper's roster date is used in the add-to-existing and check-doublement modes. In
        ' the other two modes, the selected item is parsed with CDate, which throws if the text is
        ' not a date.
        dtRosterDate = App.RosterHelpers.RosterDate
        If Not mblnAddToExisting Then
            If Not mblnCheckDoublement Then
                dtRosterDate = CDate(lstRosters.SelectedItem)
            End If
        End If

        ' SelectedIndex + 1 turns the zero-based list position into a one-based number. The dialog
        ' closes only after the parent's copy call returns.
        mParentFormInterface.ExtCopyFromDifferent(Me, mblnAddToExisting, lstRosters.SelectedIndex + 1, _
                                               mblnCheckDoublement, CStr(lstRosters.SelectedItem), _
                                               mblnCopyFromAllDepartments, dtRosterDate, _
                                               blnCopyDestDays, lstDepartments, chkCopyNames.Checked)
        Me.Close()
    End Sub

#End Region

    ''' <summary>
    ''' When the user presses F1, the key is marked handled and the video assist starts.
    ''' </summary>
    Private Sub KeyF1(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F1 Then
            e.Handled = True
            _comodMain.StartVideoAssist()
        End If
    End Sub

    ''' <summary>
    ''' Skinning and screen fitting are skipped at design time and while a capture is in progress.
    ''' </summary>
    Private Sub frmShown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then Return
        If AppSettings.ControlHelpers.CaptureInProgress Then Return
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
    End Sub

    ''' <summary>
    ''' This sets up the form only at run time: first the transfer hook, then the data fill that
    ''' depends on the constructor's fields.
    ''' </summary>
    Private Sub Form_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then Return
        SetupTransferEvents()
        LoadRosterData()
    End Sub

End Class
End Namespace
