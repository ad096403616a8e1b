' A dialog that creates a department, or edits one row of a ListView passed in by the caller. The
' constructor hands its options to Initialise. Initialise picks which payroll-code inputs are
' visible (a text box or a Xero tracking combo, for both the main and the parallel payroll). It
' also picks the ratio and max-hours inputs and, in edit mode, fills them from the selected row.
' btnOK_Click validates the input, copies it into the public fields, clears Cancelled and closes;
' the caller reads those fields afterwards. The Shown handler builds a colour menu from
' OtherDepartmentColors, so the caller must fill that list before showing the form.
Option Explicit On

Imports C1.Win.C1Command, C1.Win.C1SuperTooltip, C1.Win.C1Schedule
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Public Class frmCreateDepartment

    ''' <summary>
    ''' Starts True, so Cancel, the window close box and every failed check in btnOK_Click all leave
    ''' it True; only a fully validated OK sets it False.
    ''' </summary>
    Public Cancelled As Boolean = True
    Public DepartmentName As String
    ''' <summary>
    ''' Initialise runs from the constructor, so when an edited row has an empty Ratio or Max Hrs
    ''' cell it falls back to these initial zeros.
    ''' </summary>
    Public Ratio As Integer = 0
    Public MaxHours As Single = 0
    Public MYOBJob As String
    Public ParallelMYOBJob As String
    Public BackColour As Color
    Public ForeColour As Color
    ''' <summary>
    ''' Source of the prefilled values in edit mode (its first selected item) and the list that
    ''' btnOK_Click checks for duplicate names.
    ''' </summary>
    Dim mSiteList As ListView
    Dim mForEdit As Boolean
    'Other site/dept level used colors
    Public OtherDepartmentColors As New SortedList(Of String, Label)
    ''' <summary>
    ''' Remembers ShowMYOBJobParallel so btnOK_Click knows whether to return a parallel code or an
    ''' empty string.
    ''' </summary>
    Dim mShowParallel As Boolean = False
    ''' <summary>
    ''' One menu is shared by both colour buttons; mnuStripClip reads its SourceControl to tell
    ''' which button opened it.
    ''' </summary>
    Dim mColourMenu As ContextMenuStrip = New ContextMenuStrip

    ''' <summary>
    ''' Used by the designer; it skips Initialise, so mSiteList stays Nothing.
    ''' </summary>
    Protected Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal SiteList As ListView, ByVal ForEdit As Boolean, ByVal AllowSetSiteLevelColour As Boolean, ByVal XeroTrackCats As List(Of String), ByVal XeroParallelTrackCats As List(Of String), ByVal ShowMYOBJob As Boolean, ByVal ShowMYOBJobParallel As Boolean)
        InitializeComponent()
        ' Initialise reads global payroll settings and the site list, so it is skipped at design
        ' time.
        If Not ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
            Initialise(SiteList, ForEdit, AllowSetSiteLevelColour, XeroTrackCats, XeroParallelTrackCats, ShowMYOBJob, ShowMYOBJobParallel)
        End If
    End Sub

    Protected Sub Initialise(ByVal SiteList As ListView, ByVal ForEdit As Boolean, ByVal AllowSetSiteLevelColour As Boolean, ByVal XeroTrackCats As List(Of String), ByVal XeroParallelTrackCats As List(Of String), ByVal ShowMYOBJob As Boolean, ByVal ShowMYOBJobParallel As Boolean)
        ' Payroll-code inputs are considered only when MYOB export is by department or this
        ' location is the payroll bureau; otherwise all four are hidden below. For the five file
        ' formats the label and text box are shown, while the other named formats only retitle the
        ' label and keep the designer's visibility.
        If GlobalSettings.MYOB.ByDepartment OrElse (GarviDex.CentralisedPayrollBureau AndAlso GarviDex.ThisLocationIsPayrollBureau) Then
            Select Case GarviDex.PayrollFormat
                Case enmPayrollFormat.XML_DEPARTMENTS, enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS, enmPayrollFormat.XML, enmPayrollFormat.TABS, enmPayrollFormat.WAGELINK
                    lblTitle.Text = "MYOB Job Code (7 max) :"
                    lblTitle.Visible = True
                    txtMYOBJob.Visible = True
                Case enmPayrollFormat.WAGEEASY
                    lblTitle.Text = "MYOB Cost Centre :"
                Case enmPayrollFormat.ACCRIVIA
                    lblTitle.Text = "Accrivia Location Link :"
                Case enmPayrollFormat.EMPLOYMENT_INNOVATIONS
                    lblTitle.Text = "EI Account Code :"
                Case enmPayrollFormat.PAYPAC
                    lblTitle.Text = "PayPac Project Code :"
                Case Else
                    ' For any other format the payroll database object supplies the label text
                    ' and, through the ByRef IsLink, whether a department link code applies.
                    Dim DB As PayrollExporter.IAppInfo = DialogLauncher.PayrollDatabaseFactory.CreateDatabase(Me, GarviDex.PayrollFormat)
                    If Not DB Is Nothing Then
                        Dim IsLink As Boolean = False
                        lblTitle.Text = DB.DepartmentCodeTitle(IsLink) & " :"
                        ' A link under Xero swaps the text box for a tracking-category combo
                        ' filled from XeroTrackCats, shown only when export is by department;
                        ' without Xero the controls keep their state; no link hides both.
                        If IsLink Then
                            If UsingXero(False) Then
                                txtMYOBJob.Visible = False
                                lblTitle.Visible = GlobalSettings.MYOB.ByDepartment
                                cboXeroTrack.Visible = GlobalSettings.MYOB.ByDepartment
                                For xx As Integer = 0 To XeroTrackCats.Count - 1
                                    cboXeroTrack.Items.Add(XeroTrackCats(xx))
                                Next
                            End If
                        Else
                            lblTitle.Visible = False
                            txtMYOBJob.Visible = False
                        End If
                    End If
            End Select
            ' Stored even when the outer condition fails, so the parallel code is cleared on OK.
            mShowParallel = ShowMYOBJobParallel

            ' Mirrors the main block, using ParallelPayrollFormat, Parallel.ByDepartment,
            ' UsingXero(True) and XeroParallelTrackCats.
            If ShowMYOBJobParallel Then
                Select Case GarviDex.ParallelPayrollFormat
                    Case enmPayrollFormat.XML_DEPARTMENTS, enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS, enmPayrollFormat.XML, enmPayrollFormat.TABS, enmPayrollFormat.WAGELINK
                        lblParallelTitle.Text = "MYOB Job Code (7 max) :"
                        lblParallelTitle.Visible = True
                        txtMYOBJobParallel.Visible = True
                    Case enmPayrollFormat.WAGEEASY
                        lblParallelTitle.Text = "MYOB Cost Centre :"
                    Case enmPayrollFormat.ACCRIVIA
                        lblParallelTitle.Text = "Accrivia Location Link :"
                    Case enmPayrollFormat.EMPLOYMENT_INNOVATIONS
                        lblParallelTitle.Text = "EI Account Code :"
                    Case enmPayrollFormat.PAYPAC
                        lblParallelTitle.Text = "PayPac Project Code :"
                    Case Else
                        Dim DB As PayrollExporter.IAppInfo = DialogLauncher.PayrollDatabaseFactory.CreateDatabase(Me, GarviDex.ParallelPayrollFormat)
                        If Not DB Is Nothing Then
                            Dim IsLink As Boolean = False
                            lblParallelTitle.Text = DB.DepartmentCodeTitle(IsLink) & " :"
                            If IsLink Then
                                If UsingXero(True) Then
                                    txtMYOBJobParallel.Visible = False
                                    lblParallelTitle.Visible = GlobalSettings.Parallel.ByDepartment
                                    cboXeroTrackParallel.Visible = GlobalSettings.Parallel.ByDepartment
                                    For xx As Integer = 0 To XeroParallelTrackCats.Count - 1
                                        cboXeroTrackParallel.Items.Add(XeroParallelTrackCats(xx))
                                    Next
                                End If
                            Else
                                lblParallelTitle.Visible = False
                                txtMYOBJobParallel.Visible = False
                            End If
                        End If
                End Select
            End If
        Else
            ' These may be shown again by the non-bureau block or the edit-mode block further
            ' down.
            lblTitle.Visible = False
            txtMYOBJob.Visible = False
            lblParallelTitle.Visible = False
            txtMYOBJobParallel.Visible = False
        End If

        If GarviDex.ShowRatios Then
            ' Ratio is editable when departments are not centrally controlled, or at the payroll
            ' bureau; the same test gates the prefill in edit mode.
            If Not Depts.CentralControl OrElse (GarviDex.CentralisedPayrollBureau AndAlso GarviDex.ThisLocationIsPayrollBureau) Then
                lblRatio.Visible = True
                updRatio.Visible = True
            End If
        End If

        If GlobalSettings.Roster.EnableAlertForMaxDeptHours Then
            If Not Depts.CentralControl OrElse (GarviDex.CentralisedPayrollBureau AndAlso GarviDex.ThisLocationIsPayrollBureau) Then
                lblMaxHours.Visible = True
                txtMaxHours.Visible = True
            End If
        End If

        ' Outside a centralised bureau the five file formats always show the job-code inputs,
        ' overriding any hiding done above.
        If Not GarviDex.CentralisedPayrollBureau Then
            Select Case GarviDex.PayrollFormat
                Case enmPayrollFormat.XML_DEPARTMENTS, enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS, enmPayrollFormat.XML, enmPayrollFormat.TABS, enmPayrollFormat.WAGELINK
                    lblTitle.Text = "MYOB Job Code (7 max) :"
                    lblTitle.Visible = True
                    txtMYOBJob.Visible = True
            End Select
            Select Case GarviDex.ParallelPayrollFormat
                Case enmPayrollFormat.XML_DEPARTMENTS, enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS, enmPayrollFormat.XML, enmPayrollFormat.TABS, enmPayrollFormat.WAGELINK
                    lblParallelTitle.Text = "MYOB Job Code (7 max) :"
                    lblParallelTitle.Visible = True
                    txtMYOBJobParallel.Visible = True
            End Select
        End If

        mSiteList = SiteList
        mForEdit = ForEdit
        btnBGColour.Visible = AllowSetSiteLevelColour
        btnTextColour.Visible = AllowSetSiteLevelColour
        If ForEdit Then
            ' Edit mode needs a selected row, since every read here uses SelectedItems(0); the
            ' name is locked so the department cannot be renamed.
            txtName.Text = mSiteList.SelectedItems(0).Text
            txtName.Enabled = False
            If ShowMYOBJob Then
                If UsingXero(False) Then
                    ' The list keeps the main code in sub-item 1 and the parallel code in sub-item
                    ' 2, or in sub-item 1 when the main code is not shown.
                    cboXeroTrack.Text = mSiteList.SelectedItems(0).SubItems(1).Text
                Else
                    txtMYOBJob.Text = mSiteList.SelectedItems(0).SubItems(1).Text
                End If
            End If
            If ShowMYOBJobParallel Then
                If UsingXero(True) Then
                    ' The list holds the main code in sub-item 1 and the parallel code next to it;
                    ' with both shown the parallel code is read from sub-item 2, with only the
                    ' parallel shown from sub-item 1.
                    cboXeroTrackParallel.Text = mSiteList.SelectedItems(0).SubItems(If(ShowMYOBJob, 2, 1)).Text
                Else
                    txtMYOBJobParallel.Text = mSiteList.SelectedItems(0).SubItems(If(ShowMYOBJob, 2, 1)).Text
                End If
            End If
            ' Edit mode only: QuickBooks (outside a centralised bureau or at the bureau) and the
            ' three Reckon formats in any case show the main text box titled as a Xero track name;
            ' Employment Innovations gets its own title.
            If ((Not GarviDex.CentralisedPayrollBureau OrElse (GarviDex.CentralisedPayrollBureau AndAlso GarviDex.ThisLocationIsPayrollBureau)) AndAlso GarviDex.PayrollFormat = enmPayrollFormat.QUICKBOOKS) _
                    OrElse (GarviDex.PayrollFormat = enmPayrollFormat.RECKON_HOSTED OrElse GarviDex.PayrollFormat = enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE OrElse GarviDex.PayrollFormat = enmPayrollFormat.RECKON_IIF_FILE) Then
                txtMYOBJob.Visible = True
                lblTitle.Text = "Dept Xero Track Name :"
                lblTitle.Visible = True
            ElseIf GarviDex.PayrollFormat = enmPayrollFormat.EMPLOYMENT_INNOVATIONS Then
                txtMYOBJob.Visible = True
                lblTitle.Text = "EI Account Code :"
                lblTitle.Visible = True
            End If

            If ShowMYOBJobParallel Then
                If ((Not GarviDex.CentralisedPayrollBureau OrElse (GarviDex.CentralisedPayrollBureau AndAlso GarviDex.ThisLocationIsPayrollBureau)) AndAlso GarviDex.ParallelPayrollFormat = enmPayrollFormat.QUICKBOOKS) _
                    OrElse (GarviDex.ParallelPayrollFormat = enmPayrollFormat.RECKON_HOSTED OrElse GarviDex.ParallelPayrollFormat = enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE OrElse GarviDex.ParallelPayrollFormat = enmPayrollFormat.RECKON_IIF_FILE) Then
                    txtMYOBJobParallel.Visible = True
                    lblParallelTitle.Text = "Dept Xero Track Name :"
                    lblParallelTitle.Visible = True
                ElseIf GarviDex.ParallelPayrollFormat = enmPayrollFormat.EMPLOYMENT_INNOVATIONS Then
                    txtMYOBJobParallel.Visible = True
                    lblParallelTitle.Text = "EI Account Code :"
                    lblParallelTitle.Visible = True
                End If
            End If

            ' Both colours live on btnBGColour, which serves as the preview; the Shown handler
            ' copies them again.
            btnBGColour.BackColor = mSiteList.SelectedItems(0).BackColor
            btnBGColour.ForeColor = mSiteList.SelectedItems(0).ForeColor

            ' Columns are found by header text, so their order in the list does not matter; an
            ' index stays -1 if its header is missing.
            Dim ratioColumnId As Integer = -1
            Dim MaxHoursColumnId As Integer = -1
            For xx As Integer = 0 To mSiteList.Columns.Count - 1
                If mSiteList.Columns(xx).Text = "Ratio" Then
                    ratioColumnId = xx
                ElseIf mSiteList.Columns(xx).Text = "Max Hrs" Then
                    MaxHoursColumnId = xx
                End If
            Next

            If GarviDex.ShowRatios Then
                If Not Depts.CentralControl OrElse (GarviDex.CentralisedPayrollBureau AndAlso GarviDex.ThisLocationIsPayrollBureau) Then
                    ' An empty cell falls back to Ratio; otherwise the text is converted, e.g. "3"
                    ' becomes 3.
                    If mSiteList.SelectedItems(0).SubItems(ratioColumnId).Text <> "" Then
                        updRatio.Value = CInt(mSiteList.SelectedItems(0).SubItems(ratioColumnId).Text)
                    Else
                        updRatio.Value = Ratio
                    End If
                End If
            End If
            If GlobalSettings.Roster.EnableAlertForMaxDeptHours Then
                If Not Depts.CentralControl OrElse (GarviDex.CentralisedPayrollBureau AndAlso GarviDex.ThisLocationIsPayrollBureau) Then
                    If mSiteList.SelectedItems(0).SubItems(MaxHoursColumnId).Text <> "" Then
                        txtMaxHours.Text = mSiteList.SelectedItems(0).SubItems(MaxHoursColumnId).Text
                    Else
                        ' Relies on implicit conversion, so the fallback 0 shows as "0".
                        txtMaxHours.Text = MaxHours
                    End If
                End If
            End If

        End If

        ' An extended name length, when enabled, replaces the text box's designer MaxLength.
        If GarviDex.Custom.UsingExtendedDeptLength Then
            txtName.MaxLength = GarviDex.Custom.ExtendedDeptLength
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        'Party like vb6, trim text
        txtName.Text = txtName.Text.Trim
        ' Trimmed first, so a name of only spaces counts as blank and is not saved with stray
        ' spaces.
        If txtName.Text = "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Department name cannot be blank", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If
        ' Max hours is checked only while its box is visible; an empty value is allowed and later
        ' becomes 0.
        If txtMaxHours.Visible AndAlso txtMaxHours.Text <> "" AndAlso Not IsNumeric(txtMaxHours.Text) Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(326928), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If
        ' The typed name and the edit flag are passed on so the duplicate test knows whether this
        ' is a new department or an existing row.
        If ListAlreadyContains(mSiteList, txtName.Text, mForEdit, True) Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "A department starting with '" & txtName.Text & "' already exists", MsgBoxStyle.Exclamation, Nothing)
            Exit Sub
        End If
        ' Reached only after all three checks pass; from here the public fields hold the accepted
        ' values.
        Cancelled = False
        DepartmentName = txtName.Text
        ' Uses the same UsingXero test as Initialise, so the code is read from whichever control
        ' was shown, the text box or the tracking combo.
        If Not UsingXero(False) Then
            MYOBJob = txtMYOBJob.Text
        Else
            MYOBJob = cboXeroTrack.Text
        End If
        If Not mShowParallel Then
            ParallelMYOBJob = ""
        ElseIf UsingXero(True) Then
            ParallelMYOBJob = cboXeroTrackParallel.Text
        Else
            ParallelMYOBJob = txtMYOBJobParallel.Text
        End If
        ' Both colours come from btnBGColour because btnTextColour and the menu only change that
        ' button's ForeColor.
        BackColour = btnBGColour.BackColor
        ForeColour = btnBGColour.ForeColor
        ' Any error reading the ratio control yields 0 instead of stopping the save.
        Try
            Ratio = updRatio.Value
        Catch
            Ratio = 0
        End Try
        ' The text was already checked as numeric when visible, so "7.5" becomes 7.5 and an empty
        ' box gives 0.
        If txtMaxHours.Text <> "" Then
            MaxHours = CType(txtMaxHours.Text, Single)
        Else
            MaxHours = 0
        End If
        ' Only a new department is added here; in edit mode the caller applies the returned fields
        ' to the existing row.
        If Not mForEdit Then
            _comodFiles.Depts.Add(DepartmentName, MYOBJob, ParallelMYOBJob, "", "", Ratio, MaxHours)
        End If
        Close()
    End Sub

    ''' <summary>
    ''' Closing without setting Cancelled leaves it True for the caller.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Close()
    End Sub

    ''' <summary>
    ''' Only letters, digits, space, [ ] ( ) - # and backspace are accepted; any other key is
    ''' swallowed and beeps.
    ''' </summary>
    Private Sub txtName_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtName.KeyPress
        Select Case e.KeyChar
            Case "a"c To "z"c
            Case "A"c To "Z"c
            Case "0"c To "9"c
            Case " "c
            Case "["c
            Case "]"c
            Case "("c
            Case ")"c
            Case "-"c
            Case "#"c
            Case ControlChars.Back 'backspace chr(08)
            Case Else
                e.KeyChar = ControlChars.NullChar
                e.Handled = True
                Beep()
        End Select
    End Sub

    ''' <summary>
    ''' The picker starts from the current text colour, and only OK changes the preview.
    ''' </summary>
    Private Sub btnTextColour_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnTextColour.Click
        clrPick.Color = btnBGColour.ForeColor
        clrPick.FullOpen = True
        If clrPick.ShowDialog() = Windows.Forms.DialogResult.OK Then
            btnBGColour.ForeColor = clrPick.Color
        End If
    End Sub

    ''' <summary>
    ''' The picker starts from the current background, and only OK changes the preview.
    ''' </summary>
    Private Sub btnBGColour_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBGColour.Click
        clrPick.Color = btnBGColour.BackColor
        clrPick.FullOpen = True
        If clrPick.ShowDialog() = Windows.Forms.DialogResult.OK Then
            btnBGColour.BackColor = clrPick.Color
        End If
    End Sub

    ''' <summary>
    ''' Runs after Initialise, once OtherDepartmentColors has been filled by the caller.
    ''' </summary>
    Private Sub frmCreateDepartment_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
            Exit Sub
        End If

        'Assign other Dept level colors to other menu strip item
        For Each DeptKey As String In OtherDepartmentColors.Keys
            ' Each menu entry carries another department's colour pair, so picking one copies
            ' those colours.
            Dim BackColorMenuItem As New ToolStripMenuItem()
            BackColorMenuItem.Text = DeptKey
            BackColorMenuItem.BackColor = OtherDepartmentColors(DeptKey).BackColor
            BackColorMenuItem.ForeColor = OtherDepartmentColors(DeptKey).ForeColor
            mColourMenu.Items.Add(BackColorMenuItem)
            ' The remove-then-add pairing keeps exactly one Click handler on each item.
            RemoveHandler BackColorMenuItem.Click, AddressOf mnuStripClip
            AddHandler BackColorMenuItem.Click, AddressOf mnuStripClip
        Next

        ' Right-clicking either button opens the same menu; mnuStripClip uses the source button to
        ' decide which colour to apply.
        btnBGColour.ContextMenuStrip = mColourMenu
        btnTextColour.ContextMenuStrip = mColourMenu
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
        ' Unlike the edit-mode read in Initialise, this read is guarded, so a create dialog opened
        ' with a row selected starts from that row's colours.
        If mSiteList.SelectedItems.Count > 0 Then
            btnBGColour.BackColor = mSiteList.SelectedItems(0).BackColor
            btnBGColour.ForeColor = mSiteList.SelectedItems(0).ForeColor
        End If
        ' An empty name means create mode, so the cursor starts in the name box.
        If txtName.Text = "" Then
            txtName.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Opened from the background button, the menu copies the item's BackColor; opened from any
    ''' other control, including the text-colour button, it copies the item's ForeColor onto the
    ''' preview.
    ''' </summary>
    Public Sub mnuStripClip(Sender As Object, e As EventArgs)
        Dim btnItem As ToolStripMenuItem = DirectCast(Sender, ToolStripMenuItem)
        Dim c As ContextMenuStrip = DirectCast(btnItem.Owner, ContextMenuStrip)
        Dim sourceButton As Control = DirectCast(c.SourceControl, Control)

        'should cover most cases
        If sourceButton Is btnBGColour Then
            btnBGColour.BackColor = btnItem.BackColor
        Else
            btnBGColour.ForeColor = btnItem.ForeColor
        End If

    End Sub

End Class
End Namespace
