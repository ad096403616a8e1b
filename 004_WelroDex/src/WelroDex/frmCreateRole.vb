' Dialog that collects a role's name, background and text colours and, depending on the payroll
' setup, a main and a parallel job or department code. The caller builds it with the grid of
' existing roles and display flags, and Initialise sets each code label's text and which code
' controls show, choosing by the main and parallel payroll formats. OK checks the name against the
' grid and against the roles of the pay group returned for the current time. It then copies the
' entered values into the public fields, clears Cancelled and closes. After the form closes, the
' caller reads Cancelled and then those fields.
Namespace WelroDex
Public Class frmCreateRole

    ''' <summary>
    ''' Starts True, so closing by Cancel or the window's close box reports a cancel; only a name
    ''' that passes both duplicate checks in btnOK_Click sets it False.
    ''' </summary>
    Public Cancelled As Boolean = True
    Public RoleName As String
    Public BackColour As System.Drawing.Color
    Public ForeColour As System.Drawing.Color
    ''' <summary>
    ''' Filled from the Xero tracking combo when UsingXero(False) is true, otherwise from the text
    ''' box; left unset unless job costing or MYOB is by role.
    ''' </summary>
    Public MYOBJob As String
    Public ParallelMYOBJob As String

    ''' <summary>
    ''' Assigned only inside Initialise's MYOB-by-role or bureau branch, so in every other setup it
    ''' stays False and OK never reads the parallel code controls.
    ''' </summary>
    Private mvarShowParallelMYOBJob As Boolean = False

    ''' <summary>
    ''' Existing roles: column 0 holds the role name, and cells 1 and 2 of a selected row hold the
    ''' main and parallel codes read when editing.
    ''' </summary>
    Private mvarLibrary As uctGrid

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        'Validate
        Dim I As Integer
        Dim G As clGroups.clPayGroup
        Dim Role As Integer

        ' A name made only of spaces is treated as empty.
        If txtName.Text.Trim = "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Please Enter the Role Name.", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        'Check for Duplicate Role Names
        For I = 0 To mvarLibrary.usrRows.Count - 1
            ' Each grid row's name cell is trimmed before comparing, so " Cook" and "Cook" count
            ' as the same role.
            If CStr(mvarLibrary(0, I).Value).Trim = txtName.Text.Trim Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "The Role """ & txtName.Text.Trim & """ already exists." & vbNewLine _
                       & "Please specify a new Role Name.", MsgBoxStyle.Exclamation, Nothing)
                Exit Sub
            End If
        Next

        ' Second check against the roles of the pay group for the current time; both sides are
        ' upper-cased, so "cook" clashes with "Cook".
        G = Groups.At(Now)
        For Role = 0 To G.Roles.Count - 1
            If G.Roles(Role).Name.Trim.ToUpper = txtName.Text.Trim.ToUpper Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "The Role already exists in one or more future Pay Groups." & vbNewLine _
                       & "Please specify a new Role Name.", MsgBoxStyle.Exclamation, Nothing)
                Exit Sub
            End If
        Next

        ' Results are written only after validation, so a rejected name leaves Cancelled True and
        ' the fields untouched.
        Cancelled = False
        RoleName = txtName.Text.Trim

        If GlobalSettings.JobCostByRole = True OrElse GlobalSettings.MYOB.ByRole = True Then
            If UsingXero(False) Then
                MYOBJob = cboXeroTrack.Text
            Else
                MYOBJob = txtMYOBJob.Text
            End If
            ' The parallel code is read only when Initialise enabled it, whichever controls happen
            ' to be visible.
            If mvarShowParallelMYOBJob Then
                If UsingXero(True) Then
                    ParallelMYOBJob = cboXeroTrackParallel.Text
                Else
                    ParallelMYOBJob = txtParallelMYOBJob.Text
                End If
            End If
        End If

        ' Both colours come from the one button: its BackColor is the role background and its
        ' ForeColor the role text, so the button previews the pair, and its default colours are
        ' returned even when the pickers are hidden.
        BackColour = _btnBGColour.BackColor
        ForeColour = _btnBGColour.ForeColor
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub txtName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtName.KeyPress
        Dim chAsc As Char
        chAsc = e.KeyChar

        If Not ((chAsc >= "a"c AndAlso chAsc <= "z"c) OrElse (chAsc >= "A"c AndAlso chAsc <= "Z"c) OrElse (chAsc >= "0"c AndAlso chAsc <= "9"c) OrElse _
                chAsc = " "c OrElse chAsc = "["c OrElse chAsc = "]"c OrElse chAsc = "("c OrElse chAsc = ")"c OrElse chAsc = "-"c OrElse chAsc = "#"c OrElse chAsc = ControlChars.Back) _
                Then
            ' Any key outside letters, digits, space and [ ] ( ) - # is swallowed; ControlChars.Back is kept
            ' so Backspace still deletes.
            chAsc = ControlChars.NullChar
            ' Replacing the character with NullChar and marking it handled stops it reaching the
            ' text box.
            e.KeyChar = chAsc
            e.Handled = True
            Beep()
        End If
    End Sub

    Private Sub btnColour_click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _btnBGColour.Click
        ' Seeding the picker with the current colour means a cancelled dialog leaves the button
        ' unchanged.
        clrPick.Color = _btnBGColour.BackColor
        clrPick.FullOpen = True

        If clrPick.ShowDialog = Windows.Forms.DialogResult.OK Then
            _btnBGColour.BackColor = clrPick.Color
        End If
    End Sub

    Private Sub btnTextColour_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTextColour.Click
        ' The text colour is kept as the ForeColor of the background button rather than on its own
        ' button, so OK reads both from one place.
        clrPick.Color = Me._btnBGColour.ForeColor
        clrPick.FullOpen = True

        If clrPick.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Me._btnBGColour.ForeColor = clrPick.Color
        End If
    End Sub

    ''' <summary>
    ''' Builds the controls but skips Initialise, leaving mvarLibrary unset; a derived form using
    ''' this constructor must call Initialise before OK is clicked.
    ''' </summary>
    Protected Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal RoleList As uctGrid, ByVal ShowColourPicker As Boolean, ByVal XeroTrackCats As List(Of String), ByVal XeroTrackCatsParallel As List(Of String), ByVal ShowMYOBJob As Boolean, ByVal ShowParallelMYOBJob As Boolean)
        MyBase.New()
        InitializeComponent()
        ' Skipped at design time because Initialise reads global payroll settings.
        If Not ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
            Initialise(RoleList, ShowColourPicker, XeroTrackCats, XeroTrackCatsParallel, ShowMYOBJob, ShowParallelMYOBJob)
        End If
    End Sub

    ''' <summary>
    ''' Applies up to three passes, each able to overwrite the last: a per-format pass when MYOB is
    ''' by role or this site is the payroll bureau, a Job Number pass for non-bureau sites, then
    ''' QuickBooks/Reckon and Employment Innovations label overrides; it finally prefills the codes
    ''' when a grid row is selected.
    ''' </summary>
    Protected Sub Initialise(ByVal RoleList As uctGrid, ByVal ShowColourPicker As Boolean, ByVal XeroTrackCats As List(Of String), ByVal XeroTrackCatsParallel As List(Of String), ByVal ShowMYOBJob As Boolean, ByVal ShowParallelMYOBJob As Boolean)

        mvarLibrary = RoleList
        btnTextColour.Visible = ShowColourPicker
        _btnBGColour.Visible = ShowColourPicker

        If GlobalSettings.MYOB.ByRole = True OrElse (GarviDex.CentralisedPayrollBureau = True AndAlso GarviDex.ThisLocationIsPayrollBureau = True) Then
            Select Case GarviDex.PayrollFormat
                Case enmPayrollFormat.WAGELINK, enmPayrollFormat.TABS, enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS, enmPayrollFormat.XML, enmPayrollFormat.XML_DEPARTMENTS
                    lblTitle.Text = "Job Number"
                    lblTitle.Visible = True
                    txtMYOBJob.Visible = True
                ' These formats only change the label text; visibility stays as the designer left
                ' it.
                Case enmPayrollFormat.WAGEEASY
                    lblTitle.Text = "Department Code"
                Case enmPayrollFormat.ACCRIVIA
                    lblTitle.Text = "General Ledger Code"
                Case enmPayrollFormat.EMPLOYMENT_INNOVATIONS
                    lblTitle.Text = "Division Code"
                Case enmPayrollFormat.PAYPAC
                    lblTitle.Text = "Cost Centre"
                Case Else
                    Dim PF As PayrollExporter.IAppInfo
                    Dim HasCode As Boolean = False
                    ' When the factory returns Nothing the label keeps its previous text;
                    ' otherwise the title it gives gets " No." appended, and HasCode as it stands
                    ' after the call decides which controls show.
                    PF = DialogLauncher.PayrollDatabaseFactory.CreateDatabase(Me, GarviDex.PayrollFormat)
                    If Not PF Is Nothing Then
                        lblTitle.Text = PF.DepartmentCodeTitle(HasCode) & " No."
                        If HasCode Then
                            ' With Xero the text box is swapped for the tracking combo, shown only
                            ' when MYOB is by role and filled from XeroTrackCats, which must not
                            ' be Nothing on this path.
                            If UsingXero(False) Then
                                txtMYOBJob.Visible = False
                                lblTitle.Visible = GlobalSettings.MYOB.ByRole
                                cboXeroTrack.Visible = GlobalSettings.MYOB.ByRole
                                For CatIndex As Integer = 0 To XeroTrackCats.Count - 1
                                    cboXeroTrack.Items.Add(XeroTrackCats.Item(CatIndex))
                                Next CatIndex
                            End If
                        Else
                            lblTitle.Visible = False
                            txtMYOBJob.Visible = False
                        End If
                    End If 'can be nothing for eg. Quickbooks
            End Select

            ' Remembered so btnOK_Click knows whether to read the parallel code.
            mvarShowParallelMYOBJob = ShowParallelMYOBJob
            If ShowParallelMYOBJob Then
                Select Case GarviDex.ParallelPayrollFormat
                    Case enmPayrollFormat.WAGELINK, enmPayrollFormat.TABS, enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS, enmPayrollFormat.XML, enmPayrollFormat.XML_DEPARTMENTS
                        lblTitleParallel.Text = "Job Number"
                        lblTitleParallel.Visible = True
                        txtParallelMYOBJob.Visible = True
                    Case enmPayrollFormat.WAGEEASY
                        lblTitleParallel.Text = "Department Code"
                    Case enmPayrollFormat.ACCRIVIA
                        lblTitleParallel.Text = "General Ledger Code"
                    Case enmPayrollFormat.EMPLOYMENT_INNOVATIONS
                        lblTitleParallel.Text = "Division Code"
                    Case enmPayrollFormat.PAYPAC
                        lblTitleParallel.Text = "Cost Centre"
                    Case Else
                        Dim PF As PayrollExporter.IAppInfo
                        Dim HasCode As Boolean = False
                        PF = DialogLauncher.PayrollDatabaseFactory.CreateDatabase(Me, GarviDex.ParallelPayrollFormat)
                        If Not PF Is Nothing Then
                            lblTitleParallel.Text = PF.DepartmentCodeTitle(HasCode) & " No."
                            If HasCode Then
                                If UsingXero(True) Then
                                    txtParallelMYOBJob.Visible = False
                                    lblTitleParallel.Visible = GlobalSettings.MYOB.ByRole
                                    cboXeroTrackParallel.Visible = GlobalSettings.MYOB.ByRole
                                    For CatIndex As Integer = 0 To XeroTrackCatsParallel.Count - 1
                                        cboXeroTrackParallel.Items.Add(XeroTrackCatsParallel.Item(CatIndex))
                                    Next CatIndex
                                End If
                            Else
                                lblTitleParallel.Visible = False
                                txtParallelMYOBJob.Visible = False
                            End If
                        End If 'can be nothing for eg. Quickbooks
                End Select
            Else
                lblTitleParallel.Visible = False
                txtParallelMYOBJob.Visible = False
            End If
        Else
            ' Neither setting applies, so all code controls start hidden, though the later passes
            ' can show them again.
            lblTitle.Visible = False
            txtMYOBJob.Visible = False
            lblTitleParallel.Visible = False
            txtParallelMYOBJob.Visible = False
        End If
        ' Non-bureau sites always get the Job Number field for these formats, even when the first
        ' pass hid it.
        If GarviDex.CentralisedPayrollBureau = False Then
            Select Case GarviDex.PayrollFormat
                Case enmPayrollFormat.WAGELINK, enmPayrollFormat.TABS, enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS, enmPayrollFormat.XML, enmPayrollFormat.XML_DEPARTMENTS
                    lblTitle.Text = "Job Number"
                    lblTitle.Visible = True
                    txtMYOBJob.Visible = True

            End Select

            Select Case GarviDex.ParallelPayrollFormat

                Case enmPayrollFormat.WAGELINK, enmPayrollFormat.TABS, enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS, enmPayrollFormat.XML, enmPayrollFormat.XML_DEPARTMENTS
                    lblTitleParallel.Text = "Job Number"
                    lblTitleParallel.Visible = True
                    txtParallelMYOBJob.Visible = True

            End Select
        End If

        ' AndAlso binds tighter than OrElse, so the bureau condition applies only to QUICKBOOKS;
        ' any Reckon format matches regardless, e.g. RECKON_IIF_FILE at a non-bureau location of a
        ' centralised bureau still shows "MYOB Labour Code".
        If (GarviDex.CentralisedPayrollBureau = False OrElse GarviDex.ThisLocationIsPayrollBureau = True) AndAlso GarviDex.PayrollFormat = enmPayrollFormat.QUICKBOOKS OrElse GarviDex.PayrollFormat = enmPayrollFormat.RECKON_HOSTED _
        OrElse GarviDex.PayrollFormat = enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE OrElse GarviDex.PayrollFormat = enmPayrollFormat.RECKON_IIF_FILE Then       ' Unique for UK as MYOB is labour code not a department code
            txtMYOBJob.Visible = True
            lblTitle.Text = "MYOB Labour Code"
            lblTitle.Visible = True
        ElseIf GarviDex.PayrollFormat = enmPayrollFormat.EMPLOYMENT_INNOVATIONS Then
            txtMYOBJob.Visible = True
            lblTitle.Text = "Job Code"
            lblTitle.Visible = True
        End If
        If ShowParallelMYOBJob Then      ' Unique for UK as MYOB is labour code not a department code

            ' Same grouping as the main check: the bureau condition applies only to the QUICKBOOKS
            ' test.
            If (GarviDex.CentralisedPayrollBureau = False OrElse GarviDex.ThisLocationIsPayrollBureau = True) AndAlso GarviDex.ParallelPayrollFormat = enmPayrollFormat.QUICKBOOKS OrElse GarviDex.ParallelPayrollFormat = enmPayrollFormat.RECKON_HOSTED _
            OrElse GarviDex.ParallelPayrollFormat = enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE OrElse GarviDex.ParallelPayrollFormat = enmPayrollFormat.RECKON_IIF_FILE Then
                txtParallelMYOBJob.Visible = True
                lblTitleParallel.Text = "MYOB Labour Code"
                lblTitleParallel.Visible = True
            ElseIf GarviDex.ParallelPayrollFormat = enmPayrollFormat.EMPLOYMENT_INNOVATIONS Then
                txtParallelMYOBJob.Visible = True
                lblTitleParallel.Text = "Job Code"
                lblTitleParallel.Visible = True
            End If
        End If

        ' A selected grid row means an existing role is being edited, so its cell 1 fills the main
        ' code and cell 2 the parallel code, each into the Xero combo or the text box, matching
        ' the control OK later reads.
        If GlobalSettings.JobCostByRole = True OrElse GlobalSettings.MYOB.ByRole = True Then
            If RoleList.usrSelectedRows.Count > 0 Then
                'Editing
                If ShowMYOBJob Then
                    If UsingXero(False) Then
                        cboXeroTrack.Text = CStr(RoleList.usrSelectedRows.Item(0).Cells.Item(1).Value)
                    Else
                        txtMYOBJob.Text = CStr(RoleList.usrSelectedRows.Item(0).Cells.Item(1).Value)
                    End If
                End If
                If ShowParallelMYOBJob Then
                    If UsingXero(True) Then
                        cboXeroTrackParallel.Text = CStr(RoleList.usrSelectedRows.Item(0).Cells.Item(2).Value)
                    Else
                        txtParallelMYOBJob.Text = CStr(RoleList.usrSelectedRows.Item(0).Cells.Item(2).Value)
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub frmCreateRole_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then Exit Sub

        ' Skinning is skipped at design time like the other setup.
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
    End Sub

    Private Sub frmCreateRole_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then Exit Sub

        'Adjust the width of the Role Name Textbox
        If GarviDex.Custom.UsingExtendedRoleLength = False Then
            ' Without the extended setting names are capped at 14 characters; the width depends
            ' only on whether a capture is in progress, 175 if so and 112 otherwise.
            txtName.MaxLength = 14
            txtName.Width = If(AppSettings.ControlHelpers.CaptureInProgress, 175, 112)
        Else
            txtName.MaxLength = GarviDex.Custom.ExtendedRoleLength
            txtName.Width = If(AppSettings.ControlHelpers.CaptureInProgress, 355, 112)
        End If

        ' During a capture the form is txtName.Left plus 440 wide, plus txtMYOBJob.Width when job
        ' costing or MYOB is by role; e.g. a Left of 100 and a code box of 120 give 660. Otherwise
        ' it is a fixed 407.
        Me.Width = If(AppSettings.ControlHelpers.CaptureInProgress, If(GlobalSettings.JobCostByRole OrElse GlobalSettings.MYOB.ByRole, txtName.Left + txtMYOBJob.Width, txtName.Left) + 440, 407)
    End Sub

End Class
End Namespace
