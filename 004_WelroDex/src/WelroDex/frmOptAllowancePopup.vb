' Shows a dialog of optional allowances and returns the user's chosen inputs for them. Each
' allowance appears as a bordered panel with a checkbox, plus a number box for number-input
' allowances. The constructors copy the caller's existing inputs into ReturnAllowances. Load calls
' InitialiseOptions, which groups the user's enabled options by grouping name. AddControlstoPanel
' then renders those groups into pnlprompts and ticks the boxes from the supplied inputs. Done
' validates the ticked panels and writes a new list to ReturnAllowances with DialogResult OK.
' Cancel hands back the supplied list. The UnChecking flag keeps the one-per-group checkbox logic
' from re-entering itself.
Imports ObsaTo.Core

Namespace WelroDex
Public Class frmOptAllowancePopup

    ''' <summary>
    ''' Options passed in by the caller, narrowed to clock-in or clock-out ones by NewCommon.
    ''' SaveAndReturn uses this list for ordering and validating the inputs it builds.
    ''' </summary>
    Public UseoptAllow As List(Of OptAllowance)

    ''' <summary>
    ''' Grouping name to options, each list sorted by UserTxt. Ungrouped options go under the empty
    ''' key, as do options whose grouping equals a particular string-table entry.
    ''' </summary>
    Public GroupedOptions As New SortedList(Of String, List(Of OptAllowance))

    ''' <summary>
    ''' Display group name to the panels rendered for it, in render order. The SortedList order
    ''' decides the order in which groups are laid out. SaveAndReturn reads its results from these
    ''' panels.
    ''' </summary>
    Public GroupControls As New SortedList(Of String, List(Of Panel))

    Public UnChecking As Boolean = False

    ''' <summary>
    ''' Result the caller reads after the form closes. It starts as a separate copy of the supplied
    ''' inputs, so edits do not reach the caller's list unless Done succeeds.
    ''' </summary>
    Public ReturnAllowances As List(Of OptAllowance.Input) = New List(Of OptAllowance.Input)

    ''' <summary>
    ''' The caller's own list object, kept so Cancel can hand it back and rendering can restore
    ''' earlier choices. NewCommon removes entries from this same object.
    ''' </summary>
    Public SuppliedReturnAllowances As List(Of OptAllowance.Input)

    Public RoleColors As New SortedList(Of String, clColours.clRoleColour)


    ''' <summary>
    ''' Shared set-up for the ForAction constructor. It drops supplied inputs whose OptId matches
    ''' none of the offered options, makes the working copy and sets the clock-in/out radios. It
    ''' then narrows UseoptAllow to match.
    ''' </summary>
    Public Sub NewCommon(UseOptAllow As List(Of OptAllowance), ExistingAllowances As List(Of OptAllowance.Input), ForAction As ObsaTo.Core.AllowanceVisibility)

        Dim jsonstr As String

        Me.UseoptAllow = UseOptAllow

        SuppliedReturnAllowances = ExistingAllowances

        Dim tgtoption As OptAllowance

        If SuppliedReturnAllowances IsNot Nothing Then

            ' Walks backwards so RemoveAt never shifts an index still to be visited. With four
            ' entries, removing index 2 leaves indexes 0 and 1 where they were.
            For i = SuppliedReturnAllowances.Count - 1 To 0 Step -1

                tgtoption = AllowanceHelpers.AllowanceUtils.FindInListById(UseOptAllow, SuppliedReturnAllowances(i).OptId)

                If tgtoption Is Nothing Then

                    SuppliedReturnAllowances.RemoveAt(i)

                End If

            Next

        End If


        jsonstr = ""

        If SuppliedReturnAllowances IsNot Nothing Then


            ' A serialise-then-deserialise round trip gives ReturnAllowances entries that are
            ' separate objects from the caller's. An empty result string falls back to an empty
            ' list.
            jsonstr = ObsaTo.Core.JSONSerialise(SuppliedReturnAllowances)

            If jsonstr <> "" Then

                ReturnAllowances = ObsaTo.Core.JSONDeserialise(jsonstr, SuppliedReturnAllowances.GetType)

            Else

                ReturnAllowances = New List(Of OptAllowance.Input)

            End If

        Else

            ReturnAllowances = New List(Of OptAllowance.Input)

        End If

        ' If ForAction is neither clock-in nor clock-out, both radios end up unchecked and
        ' UseoptAllow is left unfiltered. Setting Checked also raises rdFilter_CheckedChanged, but
        ' GroupedOptions is still empty here, so that rebuild adds nothing.
        rdClockIn.Checked = ForAction = ObsaTo.Core.AllowanceVisibility.On_Clock_In

        rdClockOut.Checked = ForAction = ObsaTo.Core.AllowanceVisibility.On_Clock_Out

        If rdClockIn.Checked = True Then

            ' In Visual Basic, the parameter UseOptAllow hides the field of the same name, so the
            ' filter is applied to the list the caller passed in.
            Me.UseoptAllow = AllowanceHelpers.AllowanceUtils.FilterClockInAllowances(UseOptAllow)

        End If

        If rdClockOut.Checked = True Then

            Me.UseoptAllow = AllowanceHelpers.AllowanceUtils.FilterClockOutAllowances(UseOptAllow)

        End If


        ' Cancel is the default, so closing the form any way other than a successful Done reports
        ' Cancel.
        Me.DialogResult = DialogResult.Cancel
        pnltop.Visible = False

    End Sub

    Sub New(ByVal UseOptAllow As List(Of OptAllowance), ByVal ExistingAllowances As List(Of OptAllowance.Input), ByVal ForAction As ObsaTo.Core.AllowanceVisibility)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        NewCommon(UseOptAllow, ExistingAllowances, ForAction)

    End Sub

    ''' <summary>
    ''' Constructor that keeps every supplied input and all options unfiltered. The radios stay as
    ''' the designer set them, and FromPreview decides whether pnltop is shown.
    ''' </summary>
    Sub New(ByVal UseOptAllow As List(Of OptAllowance), ByVal ExistingAllowances As List(Of OptAllowance.Input), Optional FromPreview As Boolean = False)

        ' This call is required by the designer.
        InitializeComponent()

        Me.UseoptAllow = UseOptAllow

        SuppliedReturnAllowances = ExistingAllowances

        Dim jsonstr As String

        jsonstr = ""

        If SuppliedReturnAllowances IsNot Nothing Then

            jsonstr = JSON_Serialise(SuppliedReturnAllowances)

            If jsonstr <> "" Then

                ReturnAllowances = JSON_Deserialise(jsonstr, SuppliedReturnAllowances.GetType)

            Else

                ReturnAllowances = New List(Of OptAllowance.Input)

            End If

        Else

            ReturnAllowances = New List(Of OptAllowance.Input)

        End If

        Me.DialogResult = DialogResult.Cancel
        pnltop.Visible = FromPreview

    End Sub

    ''' <summary>
    ''' The Load handler fills the form with the prompt panel and picks the button set for the
    ''' current capture mode. It builds the options last.
    ''' </summary>
    Private Sub frmOptAllowancePopup_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        pnlprompts.Dock = DockStyle.Fill

        pnlprompts.BringToFront()

        ' Outside capture mode the standard buttons show. During capture the title bar is
        ' replaced, and ReplaceControl pairs btnDone with nbtSave and btnCancel with nlbtCancel.
        If Not AppSettings.ControlHelpers.CaptureInProgress Then

            pnlButtons.Visible = True

            pnlnlbuttons.Visible = False

        Else

            AppSettings.ControlHelpers.ReplaceTitleBar(Me)

            pnlButtons.Visible = False

            pnlnlbuttons.Visible = True

            AppSettings.ControlHelpers.ReplaceControl(btnDone, nbtSave)

            AppSettings.ControlHelpers.ReplaceControl(btnCancel, nlbtCancel)

        End If

        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)

        ' Stops here in the designer, so building options, which reads the user's settings and
        ' groups, only happens at run time.
        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then Exit Sub

        InitialiseOptions()

    End Sub


    ''' <summary>
    ''' Builds one option's panel. Both the panel and its checkbox carry the option in Tag, which
    ''' later lookups and SaveAndReturn rely on. Names use the option's Role.
    ''' </summary>
    Function RenderControlFromOption(ByVal Opt As OptAllowance) As Panel

        Dim Cb As CheckBox
        Dim pnlitembit As Panel
        Dim MaxW As Integer

        MaxW = 250

        If AppSettings.ControlHelpers.CaptureInProgress Then

            MaxW = 300

        End If

        ' Width comes from the form. With a form width of 600, MaxW is 550 and the checkbox gets
        ' CInt(247.5), which is 248 because CInt rounds halves to even.
        MaxW = Me.Width - 50

        Cb = New CheckBox

        If AppSettings.ControlHelpers.CaptureInProgress Then

            Cb = New NewCheckBox

        End If

        Cb.Text = Opt.UserTxt

        Cb.Checked = False

        Cb.Name = "cb" & Opt.Role

        Cb.Tag = Opt

        Cb.AutoSize = True

        Cb.AutoSize = False

        Cb.Width = CInt(MaxW * 0.45)

        Cb.TextAlign = ContentAlignment.MiddleLeft


        pnlitembit = New Panel()

        pnlitembit.BorderStyle = BorderStyle.FixedSingle

        pnlitembit.Padding = New Padding(10, 0, 0, 0)

        pnlitembit.Name = "panel" & Opt.Role

        pnlitembit.Width = MaxW

        ' The panel is half again as tall as the checkbox, giving a margin around it.
        pnlitembit.Height = CInt(Cb.Height * 1.5)

        Cb.Dock = DockStyle.Left

        pnlitembit.Controls.Add(Cb)

        pnlitembit.Tag = Opt


        ' Only number-input options get a text box for their value.
        If Opt.Ptype = AllowancePromptType.Number_Input Then

            Dim txb As TextBox

            txb = New TextBox

            If AppSettings.ControlHelpers.CaptureInProgress Then

                txb = New NewTextBox

            End If

            txb.Multiline = True

            txb.Height = pnlitembit.Height

            txb.Name = StringTable.StringTable.GetMessageText(305938) & Opt.Role

            txb.Text = Opt.DefVal

            txb.Dock = DockStyle.Left

            pnlitembit.Controls.Add(txb)

            ' With left docking, WinForms places the control at the front of the z-order last. So
            ' bringing the text box to the front puts it to the right of the checkbox.
            txb.BringToFront()

            ' Starts disabled. EnableDisableTextBox enables it while the checkbox is ticked.
            txb.Enabled = False

        End If

        Return pnlitembit

    End Function

    ''' <summary>
    ''' Rebuilds GroupedOptions from a clone of the user's option settings. It keeps only options
    ''' whose role belongs to the groups in effect now, then renders the panels.
    ''' </summary>
    Sub InitialiseOptions()

        Dim rolelist As List(Of clGroups.clRole)

        Dim UserOpts As APIIDList(Of OptAllowance)
        Dim I As Integer
        Dim to_J As Integer

        Dim useopt As OptAllowance

        Dim j As Integer, max_j As Integer

        Dim tgt As OptAllowance

        Dim grpname As String

        Dim tmpList As List(Of OptAllowance)

        GroupedOptions.Clear()

        GroupControls.Clear()

        rolelist = AllowanceHelpers.AllowanceUtils.GetOptAllowanceGroupRoles(_comodFiles.Groups.At(Now))

        UserOpts = _comodMain.BridatoAPIClone(_comodFiles.UserSettings.OptAllow)

        tmpList = New List(Of OptAllowance)

        to_J = rolelist.Count - 1

        For I = 0 To to_J

            useopt = AllowanceHelpers.AllowanceUtils.FindByRole(UserOpts, rolelist(I).Name)

            If useopt IsNot Nothing Then

                tmpList.Add(useopt)

            End If

        Next

        max_j = tmpList.Count - 1

        For j = 0 To max_j

            tgt = tmpList(j)

            If tgt.Enabled Then

                grpname = ""

                ' An empty grouping, or one equal to the string-table entry, is treated as
                ' ungrouped.
                If tgt.Grouping <> StringTable.StringTable.GetMessageText(703020) AndAlso tgt.Grouping <> "" Then

                    grpname = tgt.Grouping

                End If

                If Not GroupedOptions.ContainsKey(grpname) Then

                    GroupedOptions.Add(grpname, New List(Of OptAllowance))

                End If

                GroupedOptions(grpname).Add(tgt)

                ' Re-sorting after each add keeps every group ordered by UserTxt, using a
                ' culture-sensitive string comparison.
                GroupedOptions(grpname).Sort(Function(m, n) m.UserTxt.CompareTo(n.UserTxt))

            End If

        Next

        AddControlstoPanel()

    End Sub

    Public Sub SetColorForPanel(ByRef ctlopt As Control, ByVal rolename As String)


    End Sub

    ''' <summary>
    ''' Clears and rebuilds every panel from GroupedOptions. It skips options that are out of date
    ''' or wrong for the selected radio, restores earlier choices from SuppliedReturnAllowances and
    ''' lays the panels out group by group. Ticks made on screen are not carried over a rebuild.
    ''' </summary>
    Sub AddControlstoPanel()

        Dim chk As Boolean

        Dim tmplist As List(Of String) = {"IT", "Place CFO", "Office Manager", "Office Administrator", "Accountant Manager", "Accountant Payroll", "Accountant Assistant", "Operations Manager", "Logistics Coordinator", "Sales Manager", "Sales Rep", "Sales Assistant", "Marketing Manager", "Area Manager", "Shop Manager", "Shop Asst. Manager", "Shop Supervisor", "Shop Team Leader", "Shop Senior Salesperson", "Shop Salesperson", "Shop Casual Salesperson", "Dept Manager - MENS", "Dept Senior Salesperson - MENS", "Dept Salesperson - MENS", "Dept Manager - WOMENS", "Dept Senior Salesperson - WOMENS", "Dept Salesperson - WOMENS", "Dept Manager - FOOTWEAH", "Dept Manager - Cashier"}.ToList

        Dim groupoptions As List(Of OptAllowance)

        Dim optpanel As Integer
        Dim maxopt As Integer

        Dim shiftopt As OptAllowance

        Dim pnlbasic As Panel

        Dim ctlSC As CheckBox

        Dim txtbox As TextBox

        Dim tgtprev As OptAllowance.Input

        Dim ctlgrp As String

        Dim prevval As String

        Dim hasprev As Boolean

        Dim lastctl As Control

        ControlTools.ControlLayout.SuspendDrawing(pnlprompts)

        pnlprompts.Controls.Clear()

        GroupControls.Clear()

        For Each optKey As String In GroupedOptions.Keys

            ctlgrp = optKey

            ' The ungrouped key is shown under a string-table label, so GroupControls keys can
            ' differ from GroupedOptions keys.
            If optKey = "" Then

                ctlgrp = StringTable.StringTable.GetMessageText(703566)

            End If

            groupoptions = GroupedOptions(optKey)

            maxopt = groupoptions.Count - 1

            For optpanel = 0 To maxopt

                shiftopt = groupoptions(optpanel)

                If Not shiftopt.Enabled Then Continue For

                ' The start date is compared with the current time rather than today's date. An
                ' EffFrom of today at midnight is not later than 09:00 today, so that option
                ' shows.
                If shiftopt.EffTo.Date < Now.Date Then Continue For

                If shiftopt.EffFrom.Date > Now Then Continue For

                ' When neither clock radio is checked, no visibility filter applies.
                If rdClockIn.Checked AndAlso shiftopt.Show <> AllowanceVisibility.On_Clock_In Then Continue For

                If rdClockOut.Checked AndAlso shiftopt.Show <> AllowanceVisibility.On_Clock_Out Then Continue For

                pnlbasic = RenderControlFromOption(groupoptions(optpanel))

                If Not GroupControls.ContainsKey(ctlgrp) Then
                    GroupControls.Add(ctlgrp, New List(Of Panel))
                End If

                SetColorForPanel(pnlbasic, shiftopt.Role)

                GroupControls(ctlgrp).Add(pnlbasic)

                ctlSC = GetCheckBoxFromPanel(pnlbasic)

                chk = False

                prevval = ""

                hasprev = False

                If SuppliedReturnAllowances IsNot Nothing Then

                    tgtprev = Nothing

                    ' Earlier inputs are matched on the option's API_ID as text. A number-input
                    ' option counts as ticked whenever it has an entry, and its value is restored.
                    ' A checkbox-only option counts as ticked only if its stored value is
                    ' non-empty.
                    If AllowanceHelpers.AllowanceUtils.TryFindInput(SuppliedReturnAllowances, CStr(shiftopt.API_ID), tgtprev) AndAlso tgtprev IsNot Nothing Then

                        If shiftopt.Ptype <> 0 Then

                            chk = True

                            prevval = tgtprev.Val

                        Else

                            chk = tgtprev.Val <> ""

                        End If

                        hasprev = True

                    End If

                End If

                If ctlSC IsNot Nothing Then

                    ' The handler is detached while Checked is restored, so restoring a tick does
                    ' not untick other panels in the same group.
                    RemoveHandler ctlSC.CheckedChanged, AddressOf OptCBCheckUndo

                    If hasprev Then

                        ctlSC.Checked = chk

                    End If

                    AddHandler ctlSC.CheckedChanged, AddressOf OptCBCheckUndo

                End If

                txtbox = GetTextBoxFromPanel(pnlbasic)

                If txtbox IsNot Nothing Then

                    ' Starts from the default value, then shows the stored value and enables the
                    ' box when an earlier input exists.
                    txtbox.Text = shiftopt.DefVal

                    RemoveHandler ctlSC.CheckedChanged, AddressOf EnableDisableTextBox

                    If hasprev Then

                        txtbox.Text = prevval

                        txtbox.Enabled = True

                    End If

                    AddHandler ctlSC.CheckedChanged, AddressOf EnableDisableTextBox

                End If

            Next

        Next

        ' Adds panels group by group. A flow break after each group's last panel makes the next
        ' group start on a new row of the flow panel.
        With pnlprompts

            For Each strKey As String In GroupControls.Keys

                lastctl = Nothing

                For Each Item As Panel In GroupControls(strKey)

                    .Controls.Add(Item)

                    lastctl = Item

                Next

                .SetFlowBreak(lastctl, True)

            Next

        End With

        ControlTools.ControlLayout.ResumeDrawing(pnlprompts)

    End Sub

    ''' <summary>
    ''' Sender is the item's checkbox and its Parent is the item panel. Each text box in that panel
    ''' is enabled exactly when the checkbox is ticked.
    ''' </summary>
    Sub EnableDisableTextBox(ByVal Sender As Object, ByVal e As EventArgs)

        Dim src As Panel

        src = Sender.Parent

        Dim item As Object

        For Each item In src.Controls

            If TypeOf item Is TextBox AndAlso CType(Sender, CheckBox).Checked Then

                CType(item, TextBox).Enabled = True

            ElseIf TypeOf item Is TextBox Then

                CType(item, TextBox).Enabled = False

            End If

        Next

    End Sub

    ''' <summary>
    ''' When a grouped option is ticked, the other options in its group are unticked, so at most one
    ''' stays ticked. Those untick assignments raise this handler again, and the UnChecking flag
    ''' makes those nested calls return at once.
    ''' </summary>
    Sub OptCBCheckUndo(ByVal Sender As Object, ByVal e As EventArgs)

        Dim chked As Boolean

        Dim ocb As CheckBox

        Dim cpnl As Panel

        Dim tgtopt As String

        If UnChecking Then Exit Sub

        UnChecking = True

        chked = CType(Sender, CheckBox).Checked

        ' Reads the option through a late-bound property get whose name comes from the string
        ' table, then takes its Grouping.
        tgtopt = CType(CallByName(Sender, StringTable.StringTable.GetMessageText(29394), CallType.Get), OptAllowance).Grouping


        If tgtopt <> "" And tgtopt <> StringTable.StringTable.GetMessageText(703020) And chked Then

            For Each cpnl In GroupControls(tgtopt)

                If cpnl Is Sender Then Continue For

                ocb = GetCheckBoxFromPanel(cpnl)

                If Not ocb Is Nothing Then

                    ocb.Checked = False

                End If

            Next

            ' Puts the sender's own state back after the loop, in case a group member was changed
            ' along with the others.
            CType(Sender, CheckBox).Checked = chked

        End If


        UnChecking = False

    End Sub

    ''' <summary>
    ''' Any radio change rebuilds the panels. Two CheckedChanged events fire, one for the radio
    ''' leaving and one for the radio arriving, so the rebuild runs twice.
    ''' </summary>
    Private Sub rdFilter_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rdClockOut.CheckedChanged, rdClockIn.CheckedChanged, rdAll.CheckedChanged
        AddControlstoPanel()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click

        ' Hands back the caller's original list reference, which may be Nothing.
        ReturnAllowances = SuppliedReturnAllowances

        Me.DialogResult = DialogResult.Cancel

        Close()

    End Sub

    Private Sub btnDone_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDone.Click
        SaveAndReturn()
    End Sub

    ''' <summary>
    ''' Returns the first checkbox directly inside the panel, or Nothing if there is none.
    ''' </summary>
    Public Function GetCheckBoxFromPanel(ByVal Pnl As Panel) As CheckBox

        Dim itm As Object

        For Each itm In Pnl.Controls

            If TypeOf itm Is CheckBox Then

                Return CType(itm, CheckBox)

            End If

        Next

        Return Nothing

    End Function

    ''' <summary>
    ''' Returns the first text box directly inside the panel, or Nothing if there is none.
    ''' </summary>
    Public Function GetTextBoxFromPanel(ByVal Pnl As Panel) As TextBox

        Dim itm As Object

        For Each itm In Pnl.Controls

            If TypeOf itm Is TextBox Then

                Return CType(itm, TextBox)

            End If

        Next

        Return Nothing

    End Function

    ''' <summary>
    ''' Starts from a clone of ReturnAllowances. For each rendered panel it removes the existing
    ''' input for that option, then re-adds one only if the box is ticked and the value validates.
    ''' Inputs for options not currently rendered are kept as they were. Any validation error leaves
    ''' the form open and ReturnAllowances unchanged.
    ''' </summary>
    Sub SaveAndReturn()

        Dim wg As List(Of OptAllowance.Input) = New List(Of OptAllowance.Input)

        Dim tmp_chk As CheckBox

        Dim tmp_txt As TextBox

        Dim chknames As List(Of String)

        Dim ordered_opts As List(Of OptAllowance)

        Dim rowind As Long

        Dim rowopt As OptAllowance.Input

        Dim fmopt As OptAllowance

        Dim tmpval As String

        Dim errtxt As String

        Dim msg As String

        Dim vtxt As String

        Dim t As Single

        If ReturnAllowances IsNot Nothing Then

            wg = _comodMain.BridatoAPIClone(ReturnAllowances)

        End If

        chknames = New List(Of String)

        ordered_opts = UseoptAllow

        For Each UseControls As List(Of Panel) In GroupControls.Values

            For Each ctl As Panel In UseControls

                fmopt = CType(ctl.Tag, OptAllowance)

                rowopt = New OptAllowance.Input

                tmpval = ""

                rowopt.OptId = fmopt.API_ID

                tmp_chk = GetCheckBoxFromPanel(ctl)

                If tmp_chk Is Nothing Then Continue For

                If fmopt.Ptype <> 0 Then

                    If tmp_chk.Checked Then

                        tmp_txt = GetTextBoxFromPanel(ctl)

                        If tmp_txt IsNot Nothing Then

                            vtxt = tmp_txt.Text

                            ' Numeric text is parsed as Single and re-formatted with a
                            ' string-table format. Anything else becomes empty and is left to
                            ' ValidateInputValue to judge.
                            If IsNumeric(vtxt) Then

                                t = CSng(vtxt)

                                tmpval = t.ToString(StringTable.StringTable.GetMessageText(4932))

                            Else

                                tmpval = ""

                            End If

                        End If

                    End If

                Else

                    If tmp_chk.Checked Then

                        ' A ticked checkbox-only option keeps the value already in the working
                        ' list, or takes a string-table value if it has none yet.
                        rowind = AllowanceHelpers.AllowanceUtils.IndexOfOptId(wg, rowopt.OptId)

                        If rowind >= 0 Then

                            tmpval = wg(CInt(rowind)).Val

                        Else

                            tmpval = StringTable.StringTable.GetMessageText(5324)

                        End If

                    Else

                        tmpval = ""

                    End If

                End If

                errtxt = ""

                ' Removing first means an unticked option drops out of the result, and a ticked
                ' one is replaced rather than duplicated.
                AllowanceHelpers.AllowanceUtils.RemoveByOptId(wg, ordered_opts, rowopt.OptId)

                rowopt.Val = tmpval

                If tmp_chk.Checked Then

                    If AllowanceHelpers.AllowanceUtils.ValidateInputValue(wg, UseoptAllow, rowopt.OptId, tmpval, errtxt) Then

                        AllowanceHelpers.AllowanceUtils.AddOrReplaceInput(wg, ordered_opts, rowopt)

                    Else

                        chknames.Add(errtxt)

                    End If

                End If

            Next

        Next

        ' Joins every validation message with a string-table separator into one dialog, then
        ' returns without closing, so the user can correct the entries.
        If chknames.Count > 0 Then

            msg = ""

            For Each itm As String In chknames

                msg = msg & itm & StringTable.StringTable.GetMessageText(4824)

            Next

            MessageDialogs.MessageBoxCompat.ShowMessage(Me, msg, MsgBoxStyle.OkOnly, StringTable.StringTable.GetMessageText(703632))

            Exit Sub

        End If

        ' Only reached with no errors. The caller sees the new list along with DialogResult OK.
        ReturnAllowances = wg

        DialogResult = DialogResult.OK

        Close()

    End Sub

    Private Sub frmOptAllowancePopup_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Closed


    End Sub

    ''' <summary>
    ''' Re-reads the user's options and rebuilds the panels. Like every rebuild, it re-applies
    ''' choices from SuppliedReturnAllowances instead of the ticks currently shown.
    ''' </summary>
    Private Sub RefreshOptions(ByVal sender As Object, ByVal e As EventArgs)

        InitialiseOptions()

    End Sub

End Class

End Namespace
