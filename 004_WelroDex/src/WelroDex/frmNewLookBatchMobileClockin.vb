' Lists staff in a grid and lets the user tick rows to switch the Webtimer mobile clock-in on or
' off in bulk. On load, SetupGrid builds the named columns and cell styles, then LoadStaff reads
' the staff lists and fills one row per non-terminated staff member whose mobile-clock state
' matches the combo's mode. It flags missing, invalid or shared email addresses. The enable and
' disable buttons call SaveandSend, which edits the matching preUpdatestaffList entries, writes
' them back and, when enabling, queues login emails for frmSendEmail. The form then closes.
' preUpdatestaffList and StaffSharedEmail are refilled on every load and shared between these
' steps.
Imports ObsaTo
Imports RosterRules2
Imports ControlHelpers
Imports MessageDialogs
Imports GridRowUtilities
Imports Helpers2
Imports Support.LateBinding

Namespace WelroDex
Partial Public Class frmNewLookBatchMobileClockin

    ''' <summary>
    ''' Rebuilt in LoadStaff from preUpdatestaffList, and the grid rows are filled from its items.
    ''' </summary>
    Dim JnStaff As clStaff = Nothing 'JnStaff is new type

    ''' <summary>
    ''' Both lists are filled by ReadStaff in LoadStaff and passed together to WriteStaffAPI2_0.
    ''' SaveandSend edits preUpdatestaffList and refreshes staffList from _comodFiles.StaffAPI after
    ''' writing.
    ''' </summary>
    Dim staffList As Core.StaffList = Nothing
    Dim preUpdatestaffList As Core.StaffList = Nothing

    ''' <summary>
    ''' Set to the session username at the start of every LoadStaff. Passed on to ReadStaff,
    ''' GetFirstDepartmentName and WriteStaffAPI2_0.
    ''' </summary>
    Dim sPrevEmailUpdateProcess As String = ""

    ''' <summary>
    ''' Maps each email address to the distinct codes of non-terminated staff using it. A count
    ''' above one marks the address as shared.
    ''' </summary>
    Dim StaffSharedEmail As New SortedList(Of String, List(Of String))

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    ''' <summary>
    ''' Columns are addressed by name throughout the form, so renaming a column here means changing
    ''' every lookup. Rows.Count = 1 keeps only the header row, and with grid editing off only the
    ''' Select column can be edited.
    ''' </summary>
    Public Sub SetupGrid()
        With Me.nlfgrdStaff
            .Cols.Count = 0
            .Rows.Count = 1
            .AllowEditing = False
            With .Cols.Add
                .Caption = "Select"
                .Name = "Select"
                .DataType = GetType(Boolean)
                .AllowEditing = True
            End With
            With .Cols.Add
                .Caption = "Firstname"
                .Name = "Firstname"
            End With
            With .Cols.Add
                .Caption = "Surname"
                .Name = .Caption
            End With
            With .Cols.Add
                .Caption = "Department"
                .Name = .Caption
            End With
            With .Cols.Add
                .Caption = "Email"
                .Name = .Caption
            End With
            With .Cols.Add
                .Caption = "GarviDex Address"
                .Name = .Caption
                .DataType = GetType(Boolean)
                ' Shown only when the centralised payroll bureau option is on, the same condition
                ' under which LoadStaff swaps in the override email.
                .Visible = _comodFiles.GarviDex.CentralisedPayrollBureau
            End With
            With .Cols.Add
                .Caption = "GarviDex Override"
                .Name = .Caption
                .Visible = False
            End With
            With .Cols.Add
                .Caption = "StaffCode"
                .Name = .Caption
                ' Hidden, but SaveandSend reads it to find each ticked row's staff record.
                .Visible = False
            End With
            With .Cols.Add
                .Caption = "BusinessTitle"
                .Name = .Caption
                .Visible = False
            End With
            With .Cols.Add
                .Caption = "Notes"
                .Name = "Notes"
            End With
            ' Keeps Select, Firstname, Surname and Department in view while scrolling sideways.
            .Cols.Frozen = 4
            ' LoadStaff applies these named styles with Styles(name), so the names must stay in
            ' step with it.
            CType(.Styles, C1.Win.C1FlexGrid.CellStyleCollection).Add("NoEmailEntry").BackColor() = System.Drawing.Color.Yellow
            With CType(.Styles, C1.Win.C1FlexGrid.CellStyleCollection).Add("UnsentEmail")
                .BackColor() = System.Drawing.Color.Red
                .ForeColor() = System.Drawing.Color.White
            End With
            CType(.Styles, C1.Win.C1FlexGrid.CellStyleCollection).Add("ValidEmail").BackColor() = System.Drawing.Color.White
            CType(.Styles, C1.Win.C1FlexGrid.CellStyleCollection).Add("DuplicateEmail").BackColor() = System.Drawing.Color.MistyRose
            CType(.Styles, C1.Win.C1FlexGrid.CellStyleCollection).Add("SentEmail").BackColor() = System.Drawing.Color.GreenYellow
            CType(.Styles, C1.Win.C1FlexGrid.CellStyleCollection).Add("HideImage").ImageAlign = C1.Win.C1FlexGrid.ImageAlignEnum.Hide

        End With
    End Sub


    ''' <summary>
    ''' Returns ReadStaff's result; on False the grid is left as it was and the Load handler closes
    ''' the form. In "All Emails" mode only staff without mobile clock are listed, so they can be
    ''' enabled. In the other mode only staff with mobile clock are listed, so they can be reset or
    ''' disabled.
    ''' </summary>
    Public Function LoadStaff(ReloadingGrid As Boolean) As Boolean
        sPrevEmailUpdateProcess = Cloud.Session.modSession.Username
        Me.nlbtnEnable.Enabled = True
        If Me.nlcmbProcess.SelectedItem = "All Emails" Then
            Me.nlbtnEnable.Text = "Enable Webtimer App"
        Else
            Me.nlbtnEnable.Text = "Reset Webtimer App Login"
        End If
        ' The disable button only works in the mode that lists already-enabled staff.
        Me.nlbtndisable.Enabled = Me.nlcmbProcess.SelectedItem <> "All Emails"

        Dim AllTerminated As Boolean = False
        Dim staffs_Initalise As Boolean = False
        Dim EnableProcess As Boolean = Me.nlcmbProcess.SelectedItem = "All Emails"
        Dim ShowNotes As Boolean = False

        ControlTools.ControlLayout.SetWaitCursor(Me)
        ' Emptied first so that shared-address counts come from this read alone.
        StaffSharedEmail.Clear()

        staffs_Initalise = _comodSerialise.ReadStaff(Me, True, False, sPrevEmailUpdateProcess, JnStaff, staffList, preUpdatestaffList, True, False, False, True, AllTerminated, False, True, Nothing, False)
        If staffs_Initalise Then
            Me.nlfgrdStaff.Tag = False
            JnStaff = StaffUtilsv2_0.modAPIStaffv2_0.ConvertToclStaffForPrinting(preUpdatestaffList)
            Me.nlfgrdStaff.Redraw = False
            ' Drops the rows of any earlier load while keeping the header row.
            Me.nlfgrdStaff.Rows.Count = 1
            Me.nlchktoggle.Checked = False

            For ThisStaff As Integer = 0 To JnStaff.Count - 1

                Dim THISStaffCode As String = JnStaff.Item(ThisStaff).Code
                Dim THISFirstName As String = JnStaff.Item(ThisStaff).FirstName
                Dim THISSurname As String = JnStaff.Item(ThisStaff).Surname
                Dim AllowMobileClock As Boolean = StaffRosterHelpers.AllowsMobileClock(THISStaffCode)
                Dim MobilePassword As String = StaffRosterHelpers.GetMobileClockPassword(THISStaffCode)
                Dim MobileUsername As String = StaffRosterHelpers.GetMobileClockUsername(THISStaffCode)
                Dim IsNonPayroll As Boolean = JnStaff.Item(ThisStaff).IsNonPayrollEntry
                Dim Department As String = StaffRosterHelpers.GetFirstDepartmentName(sPrevEmailUpdateProcess, THISStaffCode)

                ' With the centralised bureau option on and an override set, the override address
                ' replaces the entry's own email, both in the grid and in the later login message.
                Dim THISEmailAddress As String = StaffRosterHelpers.GetEntryEmail(JnStaff.Item(ThisStaff))
                If _comodFiles.GarviDex.CentralisedPayrollBureau = True Then
                    If JnStaff.Item(ThisStaff).CentralOverrideEmailSet Then
                        THISEmailAddress = JnStaff.Item(ThisStaff).CentralOverrideEmailValue
                    End If
                End If

                'Sorting by Email Address
                If Not JnStaff.Item(ThisStaff).IsTerminated AndAlso THISEmailAddress <> "" Then
                    If StaffSharedEmail.ContainsKey(THISEmailAddress) = False Then
                        StaffSharedEmail.Add(THISEmailAddress, New List(Of String))
                    End If
                    If StaffSharedEmail(THISEmailAddress).Contains(THISStaffCode) = False Then
                        StaffSharedEmail(THISEmailAddress).Add(THISStaffCode)
                    End If
                End If

                Dim ShowRow As Boolean = False
                ' For example, in "All Emails" a staff member with AllowMobileClock False is shown
                ' and one with True is skipped.
                If EnableProcess Then
                    ShowRow = Not AllowMobileClock
                Else
                    ShowRow = AllowMobileClock
                End If

                If Not JnStaff.Item(ThisStaff).IsTerminated And ShowRow Then
                    With Me.nlfgrdStaff
                        Dim thisRow As C1.Win.C1FlexGrid.Row = .Rows.Add
                        thisRow.Item("Select") = False
                        thisRow.Item("StaffCode") = THISStaffCode
                        thisRow.Item("Firstname") = THISFirstName
                        thisRow.Item("Surname") = THISSurname
                        thisRow.Item("Department") = Department
                        thisRow.Item("Email") = THISEmailAddress
                        thisRow.Item("BusinessTitle") = ""
                        thisRow.Item("Notes") = ""

                        ' Compared in lower case, so a difference only in letter case is not
                        ' flagged. This note does not set ShowNotes, and a later note on the same
                        ' row replaces it.
                        If AllowMobileClock AndAlso MobileUsername.ToLower <> "" AndAlso MobileUsername.ToLower <> THISEmailAddress.ToLower Then
                            .SetCellStyle(.Rows.Count - 1, .Cols("Email").Index, .Styles("NoEmailEntry"))
                            thisRow.Item("Notes") = "Mobile login differs from email"
                        End If

                        ' Column 0 is Select, so the tick box turns red with white text. The Email
                        ' cell is reset to Normal, which clears any yellow set just above.
                        If THISEmailAddress = "" OrElse Not _comodMain.CheckEmailAddress(THISEmailAddress, False) Then
                            .SetCellStyle(.Rows.Count - 1, 0, .Styles("UnsentEmail"))
                            .SetCellStyle(.Rows.Count - 1, .Cols("Email").Index, .Styles("Normal"))
                            thisRow.Item("Notes") = "Missing or invalid email"
                            ShowNotes = True
                        ElseIf StaffSharedEmail.ContainsKey(THISEmailAddress) AndAlso StaffSharedEmail(THISEmailAddress).Count > 1 Then
                            Dim FoundRow As Integer = .FindRow(THISEmailAddress, 1, .Cols("Email").Index, False)
                            Do While FoundRow <> -1
                                .SetCellStyle(FoundRow, 0, .Styles("UnsentEmail"))
                                .SetCellStyle(FoundRow, .Cols("Email").Index, .Styles("Normal"))
                                .Item(FoundRow, "Notes") = "Email shared by several staff"
                                ' Starting the next search one row past the match moves past it;
                                ' FindRow returning -1 ends the loop.
                                FoundRow += 1
                                FoundRow = .FindRow(THISEmailAddress, FoundRow, .Cols("Email").Index, False)
                                ShowNotes = True
                            Loop
                        End If
                    End With
                End If
            Next

            ' Shown only if some row got a missing, invalid or shared-email note.
            Me.nlfgrdStaff.Cols("Notes").Visible = ShowNotes
            Me.nlfgrdStaff.AutoSizeCols()
            Me.nlfgrdStaff.Redraw = True
        End If

        ControlTools.ControlLayout.ResetCursor(Me)
        Return staffs_Initalise

    End Function

    Public Sub ApplyFilters()
        ' Do nothing.
    End Sub

    ''' <summary>
    ''' The grid must be built before LoadStaff adds rows and applies styles. The change handler is
    ''' attached only after the first load, so setting SelectedItem here does not load the staff
    ''' twice.
    ''' </summary>
    Private Sub frmNewLookBatchMobileClockin_Load(sender As Object, e As EventArgs) Handles Me.Load
        SetupGrid()

        nlcmbProcess.SelectedItem = "All Emails"

        If Not LoadStaff(False) Then
            Me.Close()
            Exit Sub
        End If

        ApplyFilters()

        AddHandler nlcmbProcess.SelectedIndexChanged, AddressOf nlcmbProcessSelectedIndexChanged
    End Sub

    ''' <summary>
    ''' A mode change re-reads the staff and rebuilds the grid for that mode.
    ''' </summary>
    Public Sub nlcmbProcessSelectedIndexChanged()
        LoadStaff(True)
    End Sub

    Private Sub nlbtnCancel_Click(sender As Object, e As EventArgs) Handles nlbtnCancel.Click
        Me.Close() 'exit
    End Sub
    ''' <summary>
    ''' Only "Yes" or "No" change anything. Only visible rows with a non-empty email are ticked or
    ''' unticked, so rows without an address keep their state.
    ''' </summary>
    Public Sub Setaction(Action As String)
        With Me.nlfgrdStaff
            Dim SelCol As Integer = .Cols.IndexOf("Select")
            For row As Integer = .Rows.Fixed To .Rows.Count - 1
                If .Rows(row).Visible Then
                    If Not String.IsNullOrEmpty(CStr(.Rows(row).Item("Email"))) Then
                        If Action = "Yes" OrElse Action = "No" Then
                            .Item(row, "Select") = (Action = "Yes")
                        End If
                    End If
                End If
            Next
        End With

    End Sub
    '------------------------------------------------------------------------------
    Private Sub nlfgrdStaff_Click(sender As Object, e As EventArgs) Handles nlfgrdStaff.Click
        ' Flips the tick when a data row's Select cell is clicked; clicks on the header row or
        ' other columns are ignored.
        With Me.nlfgrdStaff
            If .Cols.IndexOf("Select") >= 0 Then
                If .Row >= .Rows.Fixed Then
                    If .Col = .Cols.IndexOf("Select") Then
                        .Item(.Row, "Select") = Not .Item(.Row, "Select")
                    End If
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Ticks or unticks every eligible row at once through Setaction.
    ''' </summary>
    Private Sub nlchktoggle_CheckedChanged(sender As Object, e As EventArgs) Handles nlchktoggle.CheckedChanged
        If nlchktoggle.Checked Then
            Setaction("Yes")
        Else
            Setaction("No")
        End If
    End Sub


    ''' <summary>
    ''' Works on rows whose Select is True. The mode comes from Sender: nlbtnEnable enables, and any
    ''' other sender disables.
    ''' </summary>
    Public Sub SaveandSend(Sender As Object)

        Dim EmailsList As List(Of C1.Win.C1FlexGrid.Row) = GridRowHelper.FindRowsWithColumnFlag(CType(Me.nlfgrdStaff, C1.Win.C1FlexGrid.C1FlexGrid), "Select", True)
        Dim EmailsReadyCount As Integer = EmailsList.Count
        Dim retMessage As String
        Dim SetEmailAddress As String 'Actual email address to send from

        If EmailsReadyCount = 0 Then
            MessageBoxCompat.ShowMessage(Me, "No staff have been ticked.", MsgBoxStyle.OkOnly, "Batch Email")
            Exit Sub
        End If

        retMessage = "Number of Staff ticked: " & EmailsReadyCount.ToString & "."
        Dim emails As String = ""
        If Sender Is Me.nlbtnEnable Then
            emails = "Enable"
        Else
            emails = "Disable"
        End If

        'Set up email parameters
        Dim Emailmessages As List(Of Core.EmailMessage) = New List(Of Core.EmailMessage)

        If emails = "Enable" Then
            retMessage = retMessage & " These " & EmailsReadyCount.ToString & " staff will be enabled for the Webtimer App."
        Else
            retMessage = retMessage & " These " & EmailsReadyCount.ToString & " staff will be disabled for the Webtimer App."
        End If
        retMessage &= " Do you want to continue?"

        ' Nothing is changed unless the user answers Yes.
        If MessageBoxCompat.ShowMessage(Me, retMessage, MsgBoxStyle.YesNo, "Batch Email") <> DialogResult.Yes Then Exit Sub

        ' The sending address comes from local options. If it is blank or invalid, the user is
        ' asked for one. A valid answer is saved back to local options, and an invalid one stops
        ' the run before any staff record changes.
        _comodSerialise.ReadLocOpts(Me, "", "")
        SetEmailAddress = If(_comodFiles.LocOpts.MyEmailAddress IsNot Nothing, _comodFiles.LocOpts.MyEmailAddress, "")

        If SetEmailAddress.Trim = "" OrElse Not _comodMain.CheckEmailAddress(SetEmailAddress, False) Then
            SetEmailAddress = SkinModule.PromptInput("Please enter the email address to send from:", "Sender Email Address", "")
            If Not _comodMain.CheckEmailAddress(SetEmailAddress, False) Then
                MessageBoxCompat.ShowMessage(Me, "No Primary Email Bureau Address Setup To Send From", MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End If
            _comodFiles.LocOpts.MyEmailAddress = SetEmailAddress
            _comodSerialise.WriteLocOpts(Me)
        End If

        Dim staff_Code As String, EmailAddress As String, Username As String
        Dim FirstName As String, BusinessName As String, Message As String

        For Each EmailTo As C1.Win.C1FlexGrid.Row In EmailsList

            staff_Code = CStr(EmailTo("StaffCode"))
            FirstName = CStr(EmailTo("Firstname"))
            Dim Surname As String = CStr(EmailTo("Surname"))
            Dim StaffIndex As Integer = 0
            EmailAddress = CStr(EmailTo("Email"))
            Username = CStr(EmailTo("Email"))

            ' The record is found by the hidden StaffCode. Username is then taken from the
            ' record's own Email, while EmailAddress keeps the grid value, which may be the bureau
            ' override.
            StaffIndex = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(preUpdatestaffList, staff_Code, True)
            Dim IsTerminated As Boolean = preUpdatestaffList.Items(StaffIndex).TerminationDate.Set
            Username = preUpdatestaffList.Items(StaffIndex).Email

            If emails = "Disable" Then
                StaffRosterHelpers.SetAllowMobileClock(staff_Code, False)
                ' The stored password is replaced with a new GUID plus a fixed suffix, and the
                ' list entry is cleared too, so the write below saves the change.
                preUpdatestaffList.Items(StaffIndex).MobileClockPassword = Guid.NewGuid.ToString & "Aa1!"
                preUpdatestaffList.Items(StaffIndex).MobileClockUsername = Username
                preUpdatestaffList.Items(StaffIndex).AllowMobileClock = False
            End If

            If emails = "Enable" Then
                StaffRosterHelpers.SetAllowMobileClock(staff_Code, True)
                StaffRosterHelpers.SetMobileClockUsername(staff_Code, Username)
                ' Set through the helper and read back into the list entry, so both hold the same
                ' generated password.
                StaffRosterHelpers.SetMobileClockPassword(staff_Code, Guid.NewGuid.ToString & "Aa1!")
                preUpdatestaffList.Items(StaffIndex).MobileClockPassword = StaffRosterHelpers.GetMobileClockPassword(staff_Code)
                preUpdatestaffList.Items(StaffIndex).MobileClockUsername = Username
                preUpdatestaffList.Items(StaffIndex).AllowMobileClock = True

                ' Falls back to RegLine1 when no business name is set.
                BusinessName = If(_comodFiles.UserSettings.BusinessName <> "", _comodFiles.UserSettings.BusinessName, _comodFiles.GarviDex.RegLine1)
                Message = VbInteropHelpers.BuildRequestTemplate(FirstName, BusinessName, EmailAddress)

                ' Only enabling queues a message, addressed to the grid's email for that row.
                Dim newmail As New Core.EmailMessage(SetEmailAddress, EmailAddress, "Webtimer App Login Details", Message, "", "", "", False)
                Emailmessages.Add(newmail)
            End If

        Next

        retMessage = "Staff records have been updated. "
        Dim AtLeastOneSave As Boolean = False
        AtLeastOneSave = True

        ' One write covers all the rows edited in the loop above.
        _comodSerialise.WriteStaffAPI2_0(Me, sPrevEmailUpdateProcess, True, staffList, preUpdatestaffList, True, True)

        ' Core.FASTER picks between APIClone and a serialise and deserialise round trip to refresh
        ' staffList from the saved data.
        If Core.FASTER Then staffList = Core.APIClone(_comodFiles.StaffAPI) Else staffList = Core.JSONDeserialise(Of Core.StaffList)(Core.JSONSerialise(_comodFiles.StaffAPI))

        If AtLeastOneSave Then
            ' Messages exist only after enabling, so the send dialog opens only then. Its sent
            ' count is read after it closes.
            If Emailmessages.Count > 0 Then
                Using newBatchEmailForm As New frmSendEmail(Emailmessages)
                    newBatchEmailForm.ShowDialog(Me)

                    retMessage = retMessage & "Emails Sent: " & newBatchEmailForm.retMessagesSent.ToString & "."
                End Using
            End If

            MessageBoxCompat.ShowMessage(Me, retMessage, MsgBoxStyle.OkOnly, "Batch Selection")

            ' Rebuilds the grid so newly changed staff drop out of the current mode's list.
            LoadStaff(True)
            ApplyFilters()
            Me.nlfgrdStaff.Tag = Nothing
        Else
            MessageBoxCompat.ShowMessage(Me, "No changes were saved.", MsgBoxStyle.OkOnly, "UnsentEmail")
        End If

    End Sub

    ''' <summary>
    ''' The form closes even if SaveandSend stopped early, for example on No or an invalid sender
    ''' address.
    ''' </summary>
    Private Sub nlbtndisable_Click(sender As Object, e As EventArgs) Handles nlbtndisable.Click
        SaveandSend(sender:=sender)

        Me.Close()
    End Sub

    Private Sub nlbtnEnable_Click(sender As Object, e As EventArgs) Handles nlbtnEnable.Click
        SaveandSend(sender:=sender)
        Me.Close()
    End Sub

End Class
End Namespace
