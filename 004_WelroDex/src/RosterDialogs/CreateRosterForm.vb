' A two-step wizard dialog that collects how a new roster should be created: blank, rotating,
' copied from a previous roster, or from a template, plus a start date or a new template name.
' LoadForm fills both lists, works out a default start date and restores the user's last choices
' from LocOpts. btnNext_Click validates step 1 before showing step 2, and btnPrev_Click steps
' back. btnCreate_Click saves the choices to LocOpts, copies them into the public fields and
' closes. Callers read those fields after the dialog closes, with _proceedWithSave telling whether
' Create was pressed.
Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Imports WelroDex
Imports App
Imports ColorImaging
Imports Helpers2
Imports MessageDialogs

Namespace RosterDialogs
Partial Friend Class CreateRosterForm
	''' <summary>
	''' Current wizard step, 1 or 2, which drives panel visibility, the title and which buttons are
	''' enabled.
	''' </summary>
	Private MoveNext As Integer = 1
    Private NewNames As Boolean = False
	''' <summary>
	''' Template names passed to LoadForm, used in btnNext_Click to reject a new template name that
	''' already exists.
	''' </summary>
	Protected _templateNames As List(Of String)
    ''' <summary>
    ''' Starts True and is cleared only in btnCreate_Click, so it stays True when the dialog is
    ''' cancelled or closed any other way.
    ''' </summary>
    Public _proceedWithSave As Boolean = True

    Public SelectedStartDate As Date
    Public _resetNames As Boolean = False
    Public _hasTemplates As Boolean = False
    Public PreviousRosterDate As Date
    Public CopyNames As Boolean = False
    Public _templateRadioSelected As Boolean = False
    Public SelectedProfile As String = ""
    Public TemplateName As String = ""

    ''' <summary>
    ''' The template the new roster is copied from: the one picked in the template list, set only
    ''' when that option is chosen (empty otherwise). RosterCopyForm sets it as CopyFromName in
    ''' the same step where this form sets SelectedProfile.
    ''' </summary>
    Public ReadOnly Property CopyFrom As String
        Get
            Return SelectedProfile
        End Get
    End Property

    ''' <summary>
    ''' Reads and writes the same SelectedProfile field as CopyFrom, so setting this changes what
    ''' CopyFrom returns.
    ''' </summary>
    Public Property CopyFromName As String
        Get
            Return SelectedProfile
        End Get
        Set(ByVal value As String)
            SelectedProfile = value
        End Set
    End Property

	''' <summary>
	''' Builds the controls without calling LoadForm, so the lists stay empty.
	''' </summary>
	Protected Sub New()
		MyBase.New()

		InitializeComponent()

	End Sub

	Public Sub New(ByVal List1 As List(Of String), ByVal List2 As List(Of String), ByVal NewNames As Boolean)
		MyBase.New()

		InitializeComponent()

		' LoadForm reads settings and fills the lists, so it is skipped when the form is opened in
		' the designer.
		If Not UiHelpers.IsRunningInDesigner(Me) Then
			LoadForm(List1, List2, NewNames)
		End If
	End Sub

	''' <summary>
	''' Fills lstRosters and returns the suggested start date. With no rosters it steps forward day
	''' by day from now until the Monday-based weekday index (Monday gives 0) equals
	''' StartingWeekDayIndex; for example, Wednesday with index 0 moves five days to Monday, and a
	''' matching day stays as today. Otherwise the first roster is selected and one period is added
	''' to its date: 7 days, or 14 when fortnightly.
	''' </summary>
	Protected Function LoadRosterStartDate(ByVal List1 As List(Of String)) As Date
		Dim l1 As Date

		For i = 0 To List1.Count - 1
			lstRosters.Items.Add(List1(i))
		Next
		If lstRosters.Items.Count = 0 Then
			radPrevious.Visible = False
			grpPrevious.Visible = False
			l1 = Now
			Do While Weekday(l1, FirstDayOfWeek.Monday) - 1 <> GarviDex.StartingWeekDayIndex
				l1 = l1.AddDays(1)
			Loop
		Else
			' Selecting the first roster fires lstRosters_SelectedIndexChanged, which checks
			' radPrevious.
			lstRosters.SelectedIndex = 0
			l1 = CDate(lstRosters.SelectedItem).AddDays(CDbl(IIf(GarviDex.FortnightlyRoster, 14, 7)))
		End If
		Return l1
	End Function

	Protected Sub LoadForm(ByVal List1 As List(Of String), ByVal List2 As List(Of String), ByVal NewNames As Boolean)

		Me._templateNames = Clone(List2)

		Me.NewNames = NewNames

		chkCopyNames.Text = "Copy role names and allowance names from previous roster [≤C≥]"

		radPrevious.Text = "Copy from previous " & IIf(GarviDex.FortnightlyRoster, "fortnight ", "week ") & "[≤L≥]"

		Dim l1 As Date = LoadRosterStartDate(List1)

        For i = 0 To List2.Count - 1
            lstTemplates.Items.Add(List2(i))
        Next
        If lstTemplates.Items.Count = 0 Then
            radTemplate.Visible = False
            grpTemplate.Visible = False
        Else
            Try
                ' Restores the last used template. A stored index outside the list makes the
                ' assignment throw, and the list falls back to its first entry. Either assignment
                ' fires lstTemplates_SelectedIndexChanged, which checks radTemplate.
                lstTemplates.SelectedIndex = LocOpts.Roster.LastSelectedTemplateIndex
            Catch ex As Exception
                lstTemplates.SelectedIndex = 0
            End Try
        End If

        radRotating.Visible = SiteSettings.RotatingRosters.Use


		Me.calStartDate.SetSelectionRange(l1, l1)
		' The Day enumeration counts from Monday as 0, the same base used for StartingWeekDayIndex
		' elsewhere in this form.
		Me.calStartDate.FirstDayOfWeek = CType(GarviDex.StartingWeekDayIndex, Day)

        chkCopyNames.Checked = Not LocOpts.Roster.LastSelectedDoNotCopyNames

        ' Restores the last chosen option, but only when that option is available. Otherwise the
        ' radio left checked by the list selections above stays in effect.
        Select Case LocOpts.Roster.LastSelectedCreateRosterIndex
            Case 0 : Me.radBlank.Checked = True
            Case 1
                If SiteSettings.RotatingRosters.Use Then Me.radRotating.Checked = True
            Case 2
                If Me.lstRosters.Items.Count > 0 Then Me.radPrevious.Checked = True
            Case 3
                If Me.lstTemplates.Items.Count > 0 Then Me.radTemplate.Checked = True
        End Select


		' In new-template mode the name box is shown. Otherwise the start-date calendar is shown.
		If Me.NewNames Then
            lblInstruct.Text = "Your roster will be setup as per your template. Select a start date for your new roster below"
			Me.Text = "Create new roster from template"
			lblTemplate.Visible = True
			txtTemplate.Visible = True
        Else
            calStartDate.Visible = True
		End If
	End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub lstRosters_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstRosters.SelectedIndexChanged
        If Me.lstRosters.SelectedIndex = -1 Then Exit Sub
        With Me.radPrevious
            .Checked = True
        End With
    End Sub
    Private Sub lstTemplates_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstTemplates.SelectedIndexChanged
        If Me.lstTemplates.SelectedIndex = -1 Then Exit Sub
        With Me.radTemplate
            .Checked = True
        End With
    End Sub

    ''' <summary>
    ''' A blank roster has nothing to copy names from, so the checkbox is cleared and disabled.
    ''' Leaving blank restores the saved preference.
    ''' </summary>
    Private Sub radBlank_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles radBlank.CheckedChanged
        With Me.radBlank
            If .Checked Then
                chkCopyNames.Enabled = False
                chkCopyNames.Checked = False
            Else
                chkCopyNames.Enabled = True
                chkCopyNames.Checked = Not LocOpts.Roster.LastSelectedDoNotCopyNames
            End If

        End With
    End Sub

	Private Sub btnNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNext.Click

		' Validation runs only when leaving step 1. Any failure exits before the step counter
		' changes.
		If MoveNext = 1 Then
			If NewNames Then
                If Me.txtTemplate.Text.Trim = "" Then
                    MessageBoxCompat.ShowMessage(Me, "You must name this new template.", MsgBoxStyle.OkOnly, Nothing)
                    txtTemplate.Focus()
                    Exit Sub
                End If

                For i = 0 To _templateNames.Count - 1
                    ' Case-insensitive comparison, so "Week A" and "WEEK A" count as the same
                    ' name.
                    If _templateNames(i).Trim.ToUpper = Me.txtTemplate.Text.ToUpper Then
                        MessageBoxCompat.ShowMessage(Me, "A template with this name already exists: " & txtTemplate.Text & ". Please select another name.", MsgBoxStyle.OkOnly, Nothing)
                        Exit Sub
                    End If
                Next

                Try
                    If Not My.Computer.FileSystem.DirectoryExists(Paths.Roster(Cloud.Session.modSession.Host, Cloud.Session.modSession.Username)) Then
                        My.Computer.FileSystem.CreateDirectory(Paths.Roster(Cloud.Session.modSession.Host, Cloud.Session.modSession.Username))
                    End If

                    ' Writing and deleting an empty file tests that the name is a legal file name.
                    ' Only the exceptions a bad name gives (ArgumentException,
                    ' DirectoryNotFoundException, NotSupportedException, PathTooLongException) are
                    ' caught; any other error propagates.
                    My.Computer.FileSystem.WriteAllText(Paths.Roster(Cloud.Session.modSession.Host, Cloud.Session.modSession.Username) & "\" & txtTemplate.Text & ".xml", "", False)
                    My.Computer.FileSystem.DeleteFile(Paths.Roster(Cloud.Session.modSession.Host, Cloud.Session.modSession.Username) & "\" & txtTemplate.Text & ".xml", UIOption.OnlyErrorDialogs, RecycleOption.DeletePermanently)

                Catch ex As ArgumentException
                    MessageBoxCompat.ShowMessage(Me, "There was a problem creating your template. Please ensure you name your file correctly (please avoid special characters in your file name). If you continue to experience difficulties, please call us on (03) 9552-6064", MsgBoxStyle.OkOnly, Nothing)
                    Exit Sub
                Catch ex As Exception When TypeOf ex Is DirectoryNotFoundException OrElse TypeOf ex Is NotSupportedException OrElse TypeOf ex Is PathTooLongException
                    MessageBoxCompat.ShowMessage(Me, "There was a problem creating your template. Please ensure you name your file correctly (please avoid special characters in your file name). If you continue to experience difficulties, please call us on (03) 9552-6064", MsgBoxStyle.OkOnly, Nothing)
                    Exit Sub
                End Try

                Dim thisDate As Date = Now

                ' Converts DayOfWeek (Sunday 0) to a Monday-based index (Sunday 6). The difference
                ' to StartingWeekDayIndex is then the day offset within the current week. Example:
                ' Thursday gives 3, a start index of 0 gives -3, so RosterDate becomes the Monday
                ' three days earlier.
                Dim dow As Integer = thisDate.DayOfWeek - 1
                If dow < 0 Then dow = 6
                dow = GarviDex.StartingWeekDayIndex - dow

                RosterHelpers.RosterDate = DateAdd(DateInterval.Day, dow, Now)
			Else
				' IsValidStartDate shows its own message on failure and, on success, sets
				' RosterHelpers.RosterDate.
				If Not IsValidStartDate(Me.calStartDate.SelectionRange.Start) Then
					calStartDate.Focus()
					Exit Sub
				End If
			End If
		End If

        ' On step 2, Next is disabled and Create is enabled, so Create can only be reached after
        ' step 1 validation.
        MoveNext = MoveNext + 1
        Me.pnlStep1.Visible = MoveNext = 1
        Me.pnlStep2.Visible = MoveNext = 2

        Me.Text = "Roster Setup Wizard." & If(NewNames, " New names.", "") & " STEP " & MoveNext.ToString & "."

        Me.btnNext.Enabled = MoveNext = 1
        Me.btnPrev.Enabled = True
        Me.btnCreate.Enabled = MoveNext = 2

	End Sub

	Private Sub btnPrev_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPrev.Click
		' Mirrors btnNext_Click, but Create is always disabled because going back always lands on
		' step 1.
		MoveNext -= 1
		Me.pnlStep1.Visible = MoveNext = 1
		Me.pnlStep2.Visible = MoveNext = 2
		Me.Text = "Roster Setup Wizard." & If(NewNames, " New names.", "") & " STEP " & MoveNext.ToString & "."
		Me.btnPrev.Enabled = MoveNext = 2
		Me.btnNext.Enabled = True
		Me.btnCreate.Enabled = False
	End Sub

	Private Sub btnCreate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCreate.Click

        Dim startDate As Date = calStartDate.SelectionRange.Start
        ReadLocOpts(Me, "", "")

        ' The copy-names preference is saved only for non-blank options, because the blank option
        ' forces the box unchecked and would otherwise overwrite the preference.
        If Not radBlank.Checked Then
            LocOpts.Roster.LastSelectedDoNotCopyNames = Not chkCopyNames.Checked
        End If

        SelectedStartDate = startDate
        ' Defaults to now, and is replaced by the selected roster's date only when copying from a
        ' previous roster.
        PreviousRosterDate = Now
        CopyNames = chkCopyNames.Checked
        TemplateName = txtTemplate.Text

        ' Options are tested in the order blank, rotating, previous, template, and the first
        ' checked one wins. The template branch is the fallback, reached when none of the other
        ' three is checked.
        If radBlank.Checked Then
            LocOpts.Roster.LastSelectedCreateRosterIndex = 0
            WriteLocOpts(Me)
        ElseIf radRotating.Checked Then
            LocOpts.Roster.LastSelectedCreateRosterIndex = 1
            WriteLocOpts(Me)
            ' Set only for the rotating option, despite its name.
            _templateRadioSelected = True
        ElseIf radPrevious.Checked Then
            LocOpts.Roster.LastSelectedCreateRosterIndex = 2
            WriteLocOpts(Me)
            _resetNames = True
            PreviousRosterDate = CDate(lstRosters.SelectedItem)
        Else
            LocOpts.Roster.LastSelectedCreateRosterIndex = 3
            LocOpts.Roster.LastSelectedTemplateIndex = lstTemplates.SelectedIndices(0)
            WriteLocOpts(Me)
            SelectedProfile = CStr(lstTemplates.SelectedItem)
        End If

		' Cleared just before closing so the caller can tell a Create from a cancel.
		_proceedWithSave = False
		Me.Close()
	End Sub

    ''' <summary>
    ''' Rejects a start date equal to an existing roster's date. Dates are compared by their short
    ''' date strings, so the time of day is ignored. It then rejects any date for which
    ''' CheckStartDateFallsOnValidDay returns a non-empty message.
    ''' </summary>
    Protected Function IsValidStartDate(ByVal startDate As Date) As Boolean
        Dim strMess As String
        Dim j As Integer = Me.lstRosters.Items.Count - 1

        For i As Integer = 0 To j
            Dim s As String = startDate.ToShortDateString
            If s = CDate(Me.lstRosters.Items.Item(i)).ToShortDateString Then
                MessageBoxCompat.ShowMessage(Me, "Start date selected does not match the start date prefered by one or more templates.", MsgBoxStyle.Exclamation, Nothing)
                Return False
            End If
        Next

        strMess = CheckStartDateFallsOnValidDay(startDate, True, SiteSettings)

        If strMess <> "" Then
            MessageBoxCompat.ShowMessage(Me, strMess, MsgBoxStyle.OkOnly, Nothing)
            Return False
        End If

        RosterHelpers.RosterDate = CDate(Format(startDate, ""))
        Return True
    End Function

	''' <summary>
	''' F1 starts the video assist and marks the key handled so it is not processed further.
	''' </summary>
	Private Sub CreateRosterForm_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
		Select Case e.KeyCode
			Case Keys.F1
				e.Handled = True
                StartVideoAssist()
		End Select
	End Sub

	Private Sub radTemplate_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles radTemplate.CheckedChanged
		' The template list can only be used while its option is checked.
		Me.grpTemplate.Enabled = Me.radTemplate.Checked
	End Sub

	Private Sub radPrevious_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles radPrevious.CheckedChanged
        Me.grpPrevious.Enabled = Me.radPrevious.Checked
	End Sub

	Private Sub CreateRosterForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Skinning is skipped in the designer, as in the constructor.
        If Not UiHelpers.IsRunningInDesigner(Me) Then
            SkinModule.SkinFormAndFitScreen(Me, True)
        End If
	End Sub

End Class
End Namespace
