' Offers a menu of roster-copy actions and hands each chosen action to the ILeaveView it was built
' with. The week-level buttons ask for confirmation and then call that view directly. The day,
' different, rotating and template options first open a modal DayPickerForm or DayRosterForm,
' passing this form as the callback target. That child calls back ExtCopyDay or
' ExtCopyFromDifferent, which forward to the view and close this form. In the constructor, site
' settings decide which buttons are visible, and confirmed days in the shared clSubmitted decide
' which are enabled.
Imports WelroDex
Imports RosterDayPicker
Imports ReportLibrary
Imports RosterForms.RosterForm
Imports MessageDialogs

Namespace RosterCopyForms
Partial Friend Class CopyRosterForm
    Implements RosterDayPicker.DayPickerForm.IDayCopyTarget
    Implements ReportLibrary.DayRosterForm.IRosterCopier

    ''' <summary>
    ''' Used only to pass on to DayPickerForm when copying this day.
    ''' </summary>
    Private mboolFirstRosterTab As Boolean

    ''' <summary>
    ''' Receives every copy action. After forwarding, this form closes.
    ''' </summary>
    Private mfrmDutyRoster As ILeaveView
    ''' <summary>
    ''' The day being copied, handed to DayPickerForm as its starting index.
    ''' </summary>
    Private mintCopyDayIndex As Integer
    Private mListOfDates As List(Of String)
    ''' <summary>
    ''' Shared with each DayRosterForm this form opens, and read here for confirmed days.
    ''' </summary>
    Private clsSubmitted As clSubmitted
    Private WeeksDifferent As List(Of String) = New List(Of String)

    Public Sub New(ByVal frmDutyRoster As ILeaveView, ByVal CopyDayIndex As Integer, ByVal ListOfDates As List(Of String), ByVal blnFirstRosterTab As Boolean, ByVal clsSubmittedParam As clSubmitted)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        mboolFirstRosterTab = blnFirstRosterTab

        ' Visible is set from settings and Enabled by the loop below. A hidden button stays hidden
        ' even when it is enabled.
        btnCopyRotating.Visible = _comodFiles.SiteSettings.RotatingRosters.Use
        mfrmDutyRoster = frmDutyRoster
        mintCopyDayIndex = CopyDayIndex
        mListOfDates = ListOfDates
        btnCopyWeek1Week2.Visible = _comodFiles.GarviDex.FortnightlyRoster
        btnCopyWeek2Week1.Visible = _comodFiles.GarviDex.FortnightlyRoster
        btnSwap.Visible = _comodFiles.GarviDex.FortnightlyRoster

        clsSubmitted = clsSubmittedParam

        ' Indices 0 to 13 span both weeks of a fortnight. Any confirmed day disables Copy Week 2
        ' to Week 1 and Swap Weeks. Copy this Week to Week 2 is disabled only by a confirmed index
        ' of 7 or above.
        For i = 0 To 13
            ' For example, if only day 3 is confirmed, Copy Week 2 to Week 1 and Swap are disabled
            ' but Copy Week 1 to Week 2 stays enabled. If day 9 is confirmed, all three are
            ' disabled.
            If clsSubmitted.DayIsConfirmed(i) Then
                If i >= 7 Then
                    btnCopyWeek1Week2.Enabled = False
                End If

                btnCopyWeek2Week1.Enabled = False
                btnSwap.Enabled = False
            End If
        Next
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnCopyDifferent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopyDifferent.Click
        ' The three flags separate the DayRosterForm modes: all False here, the first True for
        ' rotating, and the second True for template.
        Dim CopyDiffDay As DayRosterForm = New DayRosterForm(Me, False, False, False, mListOfDates, clsSubmitted, Nothing)
        ' ShowDialog blocks until the child closes. If the child calls ExtCopyFromDifferent, this
        ' form closes before ShowDialog returns, and the child is then disposed.
        CopyDiffDay.ShowDialog(Me)
        CopyDiffDay.Dispose()
    End Sub
    ''' <summary>
    ''' Callback from DayPickerForm. It forwards the chosen day and the Difference flag unchanged,
    ''' then closes this menu.
    ''' </summary>
    Public Sub ExtCopyDay(ByVal WhichDay As Integer, ByVal Difference As Boolean) Implements RosterDayPicker.DayPickerForm.IDayCopyTarget.ExtCopyDay
        Call mfrmDutyRoster.ExtCopyDay(WhichDay, Difference)
        Me.Close()
    End Sub


    Private Sub btnCopyThis_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopyThis.Click
        ' Passes Me so the picker can call ExtCopyDay on this form.
        Dim frmCopyDay As DayPickerForm = New DayPickerForm(Me, mintCopyDayIndex, mListOfDates, mboolFirstRosterTab)
        frmCopyDay.ShowDialog(Me)
        frmCopyDay.Dispose()
    End Sub

    Private Sub btnCopyRotating_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopyRotating.Click
        Dim frmCopyRotating As DayRosterForm = New DayRosterForm(Me, True, False, False, mListOfDates, clsSubmitted, Nothing)
        frmCopyRotating.ShowDialog(Me)
        frmCopyRotating.Dispose()
    End Sub

    Private Sub frmDutyRosterCopy_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                ' Marking the key handled stops further processing of F1 once help starts.
                e.Handled = True
                _comodMain.StartVideoAssist()
        End Select
    End Sub

    Private Sub btnCopyTemplate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopyTemplate.Click
        Dim frmCopyTemplate As DayRosterForm = New DayRosterForm(Me, False, True, False, mListOfDates, clsSubmitted, Nothing)
        frmCopyTemplate.ShowDialog(Me)
        frmCopyTemplate.Dispose()
    End Sub
    Private Sub btnCopyWeek1Week2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopyWeek1Week2.Click
        ' DefaultButton2 makes Cancel the default, so pressing Enter does not copy. Only Cancel
        ' aborts, and any other result goes ahead.
        If MessageBoxCompat.ShowMessage(Me, "Copy Week 1 to Week 2?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Exclamation Or MsgBoxStyle.DefaultButton2, Nothing) = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If

        Call mfrmDutyRoster.ExtCopyWeek1Week2()
        Me.Close()
    End Sub

    Private Sub btnCopyWeek2Week1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopyWeek2Week1.Click
        If MessageBoxCompat.ShowMessage(Me, "Copy Week 2 to Week 1?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Exclamation Or MsgBoxStyle.DefaultButton2, Nothing) = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If

        Call mfrmDutyRoster.ExtCopyWeek2Week1()
        Me.Close()
    End Sub

    Private Sub btnSwap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSwap.Click

        If MessageBoxCompat.ShowMessage(Me, "Are you sure that you want to swap (week 1 <-> week 2)?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Exclamation Or MsgBoxStyle.DefaultButton2, Nothing) = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If

        ' Same confirm-then-forward pattern as the two week-copy buttons, after which the menu
        ' closes.
        mfrmDutyRoster.ExtSwapWeeks()
        Call Me.Close()
    End Sub
    ''' <summary>
    ''' Callback from DayRosterForm. It forwards all ten arguments unchanged to the view, then
    ''' closes this menu.
    ''' </summary>
    Public Sub ExtCopyFromDifferent(ByVal bfrmCallingForm As Form, ByVal blnCopyChecked As Boolean, ByVal xintStartDayOfCopy As Integer, ByVal blnRemovePatternBreaker As Boolean, ByVal xstrRotatingRoster As String, ByVal blnIncludeLeave As Boolean, ByVal xdtmChangesAsOf As Date, ByVal bytRosterWeek As Boolean(), ByVal xstrWeeksCopiedFrom As List(Of String), ByVal blnCopyEmployeeComments As Boolean) Implements ReportLibrary.DayRosterForm.IRosterCopier.ExtCopyFromDifferent
        Call mfrmDutyRoster.ExtCopyFromDifferent(bfrmCallingForm, blnCopyChecked, xintStartDayOfCopy, blnRemovePatternBreaker, xstrRotatingRoster, blnIncludeLeave, xdtmChangesAsOf, bytRosterWeek, xstrWeeksCopiedFrom, blnCopyEmployeeComments)
        Me.Close()
    End Sub

    Private Sub frmDutyRosterCopy_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    End Sub

    Private Sub frmDutyRosterCopy_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Runs on the Shown event, so skinning and screen fitting happen once the form is first
        ' displayed.
        Call Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
    End Sub

End Class
End Namespace
