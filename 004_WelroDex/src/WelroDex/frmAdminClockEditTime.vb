' Collects a single clock-on time for one staff member on one date and passes it back to the
' opening clock-edit form. The constructor stores the parent form, edit mode, date and staff code,
' and presets the time picker. OK validates the chosen time against the business day, which can
' run past midnight. It then makes sure a role and department are selected as the prompt settings
' require. Finally it calls the parent's update or add method and closes.
Imports AppSettings
Imports ClockOn.Rules
Imports ClockRoleHelpers
Imports ColorImaging
Imports Helpers2
Imports MessageDialogs

Namespace WelroDex
Public Class frmAdminClockEditTime

#Region " Windows Form Designer generated code "

    Protected Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

    ''' <summary>
    ''' Initialisation is skipped in the designer, so the parent form and clTime need only be valid
    ''' at run time.
    ''' </summary>
    Public Sub New(ByVal ParentForm As frmAdminClockEdit, ByVal ForEdit As Boolean, ByVal EditTime As clTime, ByVal ForDate As Date, ByVal StaffCode As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If Not UiHelpers.IsRunningInDesigner(Me) Then
            Call Initialise(ParentForm, ForEdit, EditTime, ForDate, StaffCode)
        End If
    End Sub

    Private mForEdit As Boolean
    Private mParentForm As frmAdminClockEdit
    Private mEditDate As Date
    Private mUserCode As String

    Protected Sub Initialise(ByVal ParentForm As frmAdminClockEdit, ByVal ForEdit As Boolean, ByVal EditTime As clTime, ByVal ForDate As Date, ByVal StaffCode As String)

        mForEdit = ForEdit
        ' The formatted string converts back to a Date at midnight, so any time part of ForDate is
        ' dropped.
        mEditDate = Format(ForDate, "d-MMM-yyyy")
        mParentForm = ParentForm
        mUserCode = StaffCode
        If mForEdit Then
            Me.Text = "Edit Start Time"
            ' In edit mode EditTime must not be Nothing; in add mode it is ignored and the picker
            ' starts at the current time.
            dtpTime.Value = EditTime.ToDate(ForDate, False)
        Else
            Me.Text = "Add New Start Time"
            dtpTime.Value = Now
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim EditTime As clTime
        Dim DayStart As Date
        Dim DayEnd As Date
        Dim roleMsg As String
        Dim retStr As String

        'Start with the CLOCK ON Time
        Dim NewDate As Date = CDate(Format(mEditDate, "d-MMM-yyyy") & " " & Format(dtpTime.Value, "h:mm:ss tt"))
        ' EditTime begins with the picker's clock time on the edit date; the checks below may
        ' shift its hour by a day.
        EditTime = New clTime(mEditDate, NewDate)
        DayStart = ClockOnHelpers.GetBusinessDayStart(mEditDate)
        DayEnd = ClockOnHelpers.GetBusinessDayEnd(mEditDate)

        ' If DayStart were 06:00 on the edit date and DayEnd 03:00 the next day, a pick of 01:30
        ' falls before DayStart, so Hour becomes 25. One day later, 01:30, is still within DayEnd,
        ' so it is accepted.
        If NewDate < DayStart Then
            EditTime.Hour = EditTime.Hour + 24    'Allow edit Times after midnight.
            If NewDate.AddDays(1) > DayEnd OrElse DayStart.Date < mEditDate.Date Then
                MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(617340) & Format(DayStart, StringTable.StringTable.GetMessageText(373126)) & StringTable.StringTable.GetMessageText(125730) & Format(DayEnd, StringTable.StringTable.GetMessageText(373126)), MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End If
        ElseIf NewDate > DayEnd Then
            ' A time past the business day end is pulled back a day; it is rejected if that moves
            ' it before the day start.
            EditTime.Hour = EditTime.Hour - 24
            If NewDate.AddDays(-1) < DayStart Then
                MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(617340) & Format(DayStart, StringTable.StringTable.GetMessageText(373126)) & StringTable.StringTable.GetMessageText(125730) & Format(DayEnd, StringTable.StringTable.GetMessageText(373126)), MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End If
        End If

        ' During capture with both prompts on, the user is prompted only when role or department
        ' is blank, and only then is the pair resolved.
        If ControlHelpers.CaptureInProgress AndAlso ClockOnHelpers.IsRolePromptEnabled() AndAlso ClockOnHelpers.IsDeptPromptEnabled() Then
            If RosterHelpers.SelectedRole = "" Or RosterHelpers.SelectedDepartment = "" Then
                RosterHelpers.PromptForRoleAndDepartment(mUserCode)
                roleMsg = ""
                If Not ClockOnHelpers.TryResolveClockOnRole(RosterHelpers.SelectedDepartment, RosterHelpers.SelectedRole, roleMsg) Then
                    MessageBoxCompat.ShowMessage(Me, roleMsg, MsgBoxStyle.OkOnly, Nothing)
                    Exit Sub
                End If
            End If
        Else
            ' Otherwise a blank required value triggers a prompt, selections whose prompt is off
            ' are cleared, and the role is always resolved before saving.
            If ClockOnHelpers.IsRolePromptEnabled() And RosterHelpers.SelectedRole = "" Then
                RosterHelpers.PromptForRoleAndDepartment(mUserCode)
            ElseIf ClockOnHelpers.IsDeptPromptEnabled() And RosterHelpers.SelectedDepartment = "" Then
                RosterHelpers.PromptForRoleAndDepartment(mUserCode)
            ElseIf Not ClockOnHelpers.IsRolePromptEnabled() Then
                RosterHelpers.SelectedRole = ""
                If Not ClockOnHelpers.IsDeptPromptEnabled() Then RosterHelpers.SelectedDepartment = ""
            ElseIf Not ClockOnHelpers.IsDeptPromptEnabled() Then
                RosterHelpers.SelectedDepartment = ""
            End If

            retStr = ""
            If Not ClockOnHelpers.TryResolveClockOnRole(RosterHelpers.SelectedDepartment, RosterHelpers.SelectedRole, retStr) Then
                MessageBoxCompat.ShowMessage(Me, retStr, MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End If
        End If

        ' The parent form stores the time; this form keeps no record of it after closing.
        If mForEdit Then    'Updating Data
            Call mParentForm.ExtUpdateClockTime(EditTime)
        Else 'Adding new Row
            Call mParentForm.ExtAddClockTime(EditTime)
        End If

        Me.Close()

    End Sub

    Private Sub frmAdminClockEditTime_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        ' F1 is marked handled so the key goes no further, then the video assist starts.
        If e.KeyCode = Keys.F1 Then
            e.Handled = True
            Call _comodMain.StartVideoAssist()
        End If
    End Sub

    Private Sub frmAdminClockEditTime_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If Not UiHelpers.IsRunningInDesigner(Me) Then SkinModule.SkinFormAndFitScreen(Me, True)

    End Sub
End Class
End Namespace
