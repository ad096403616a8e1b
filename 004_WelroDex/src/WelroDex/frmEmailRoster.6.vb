' Builds and queues one roster email per staff row, saves the form's email settings, reloads the
' roster when the week picker changes, and lays out the staff grid. BuildEmailMessages finds the
' staff entry and checks its address. It then has the mHours row render the body and assembles an
' EmailMessage with CC, BCC, read receipt and attachments, then appends it to the caller's list.
' cboRoster_SelectedIndexChanged uses _isLoadingRoster as a re-entry guard and replaces
' _currentRoster with the freshly loaded roster. SaveEmailOptions copies the form's choices into
' LocOpts and persists them before closing.
Option Strict Off

Imports C1.Win.C1FlexGrid
Imports WAPI = ObsaTo
Imports APIBase = SolriNia

Namespace WelroDex
Partial Public Class frmEmailRoster
    Inherits System.Windows.Forms.Form

    ' Repeats mHours of frmEmailRoster.2.vb (line 8), the copy that is built.
#If False Then
    Public Property mHours() As clHoursRoster
#End If

    ''' <summary>
    ''' Adds at most one message to msList. An empty address, or one that CheckEmailAddress rejects,
    ''' shows a message naming CurrSiteName and returns with nothing added.
    ''' </summary>
    Private Sub BuildEmailMessages(currFirstDay As WAPI.Core.PubHols, currLastDay As WAPI.Core.PubHols, ByVal CurrSiteName As String, StaffIndex As Integer,
                         ByRef msList As List(Of WAPI.Core.EmailMessage), ByRef missingEmails As List(Of String),
                         chk As Boolean, excludeHiddenUsers As Boolean)

        Dim RowNo As Integer
        Dim Staff As clStaff.Entry
        Dim AttachString As String
        Dim MySiteName As String
        Dim EmailAdrs As String
        Dim RolesList As List(Of String)
        Dim EmailText As String
        Dim cal As vCalendar
        Dim EmailBody As String
        Dim HeadersEmailAddress As String
        Dim CcAddresses As String
        Dim BccAddress As String
        Dim MaxRoleNo As Integer
        Dim RoleNo As Integer
        Dim AttachFilename As String
        Dim AttachFile As WAPI.Core.EmailMessage.Attachment
        Dim ms As WAPI.Core.EmailMessage
        Dim EmailSubject As String

        RowNo = -1
        RowNo = FindStaffIndex(App.RosterHelpers.CurrentStaff, mHours.Rows(StaffIndex).StaffCode, True)

        ' A blank Entry is used when the staff code is not found (RowNo stays -1), so the address
        ' lookup below never receives Nothing.
        Staff = New clStaff.Entry
        If RowNo <> -1 Then
            Staff = App.RosterHelpers.CurrentStaff(RowNo)
        End If

        AttachString = RosterRules2.StaffRosterHelpers.GetEntryEmail(Staff)

        If AttachString = "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, GetResourceObject(768008) & CurrSiteName & GetResourceObject(17374), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        If Not _comodMain.CheckEmailAddress(AttachString, False) Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, GetResourceObject(768084) & AttachString & GetResourceObject(745934) & CurrSiteName & GetResourceObject(745950), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        ' The site name comes from the first site. When it equals one particular message text,
        ' FixSiteName supplies the name instead, and the result is trimmed before use in the body
        ' and subject.
        MySiteName = _comodFiles.GarviDex.Sites(0).FullSiteName
        EmailAdrs = Me.txtFromEmail.Text
        If MySiteName = StringTable.StringTable.GetMessageText(766426) Then
            MySiteName = FixSiteName()
        End If
        MySiteName = MySiteName.Trim()

        ' Collects the names of roles flagged NoRosterPrint and hands them to CreateEmailMessage.
        RolesList = New List(Of String)
        MaxRoleNo = _comodFiles.Groups.Current.Roles.Count - 1
        For RoleNo = 0 To MaxRoleNo
            If _comodFiles.Groups.Current.Roles(RoleNo).NoRosterPrint Then
                RolesList.Add(_comodFiles.Groups.Current.Roles(RoleNo).Name)
            End If
        Next

        ' Custom text is passed only when UseEmailText is set; otherwise an empty string goes
        ' through.
        EmailText = ""
        If _comodFiles.LocOpts.Roster.UseEmailText Then
            EmailText = _comodFiles.LocOpts.Roster.EmailText
        End If

        cal = New vCalendar
        ' cal starts empty here; its ToString is later saved as the calendar attachment. chk
        ' selects 7 or 0 as an argument. The even-index flag is the same test the picker handler
        ' uses: SelectedIndex 2 gives True, 3 gives False.
        EmailBody = mHours.Rows(StaffIndex).CreateEmailMessage(cal, currFirstDay, currLastDay, GetRosterStartDate(),
                                   If(chk, 7, 0), MySiteName, CurrSiteName, CType(Me.RosterType, WAPI.Core.RosterType), TemplateName,
                                   _emailWeekly, Me.cboRoster.SelectedIndex Mod 2 = 0, _comodFiles.GarviDex.Custom.SuppressNoShiftWhenEmailingRoster,
                                   RolesList, GetSplitBreakDifferential(_comodFiles.GarviDex), excludeHiddenUsers, EmailText,
                                   _comodFiles.GlobalSettings.Roster.BreakPrint,
                                   EmailAdrs)

        HeadersEmailAddress = Me.txtFromEmail.Text
        ' One resource string in the CC text is swapped for another before the text is used as the
        ' CC list.
        CcAddresses = GetCcTextBox(Me).Text.Replace(GetResourceObject(21468), GetResourceObject(33868))
        ' When the BCC box is ticked, the sender gets a blind copy; otherwise the BCC is empty.
        BccAddress = If(GetBccCheckBox(Me).Checked, Me.txtFromEmail.Text, "")

        ' The subject combines the site name, wording that depends on _emailWeekly, and the
        ' picker's text. Template rosters replace the whole subject with the template name.
        EmailSubject = StringTable.StringTable.GetMessageText(88914) & MySiteName & StringTable.StringTable.GetMessageText(16830) &
                       IIf(_emailWeekly, GetResourceObject(125904), StringTable.StringTable.GetMessageText(125882)) &
                       GetResourceObject(237334) & Me.cboRoster.Text

        If Me.RosterType = enumRosterType.TEMPLATE Then
            EmailSubject = GetResourceObject(768126) & TemplateName
        End If

        ' A read receipt, when ticked, is requested back to the sender address.
        ms = New WAPI.Core.EmailMessage(HeadersEmailAddress, AttachString, EmailSubject, EmailBody, CcAddresses, BccAddress,
                           If(Me.chkReadReceipt.Checked, HeadersEmailAddress, ""), False)

        ' Every path in _attachmentPaths becomes an attachment, so each staff member's message
        ' carries the same user-chosen files.
        If _attachmentPaths.Count > 0 Then
            For Each AttachFilename In _attachmentPaths
                AttachFile = New WAPI.Core.EmailMessage.Attachment(AttachFilename)
                ms.Attachments.Add(AttachFile)
            Next
        End If

        ' Only normal rosters get the calendar file, written to the temp folder under a name built
        ' from the staff member's first name and surname. Any exception while saving or attaching
        ' is ignored, so the message is still queued without the calendar.
        If Me.RosterType = enumRosterType.NORMAL_ROSTER Then

            Try
                Dim SaveString As String = GetTempFolderPath()

                SaveString = SaveString & StringTable.StringTable.GetMessageText(88914) & Staff.FirstName &
                             StringTable.StringTable.GetMessageText(4832) & Staff.Surname & GetResourceObject(768162)

                Call New Utils().SaveTofile(Nothing, SaveString, cal.ToString(), False)
                ms.Attachments.Add(New WAPI.Core.EmailMessage.Attachment(SaveString))

            Catch
            End Try
        End If

        msList.Add(ms)

    End Sub

    ''' <summary>
    ''' During a capture the form just closes and no settings are written.
    ''' </summary>
    Private Sub SaveEmailOptions(sender As Object, e As EventArgs)
        If AppSettings.ControlHelpers.CaptureInProgress Then
            Me.Close()
            Exit Sub
        End If

        ' Local options are read first so the fields set below are saved over current values.
        _comodSerialise.ReadLocOpts(Me, "", "")
        _comodFiles.LocOpts.MyEmailAddress = Me.txtFromEmail.Text.Trim()
        _comodFiles.LocOpts.Roster.ReadReceipt = Me.chkReadReceipt.Checked

        ' EmailWeekly is stored only for fortnightly rosters, matching the only case where
        ' week-by-week applies.
        If _comodFiles.GarviDex.FortnightlyRoster Then
            _comodFiles.LocOpts.Roster.EmailWeekly = Me.chkWeekByWeek.Checked
        End If

        ' Text is stored only when the message box is ticked and the text is not blank. Otherwise
        ' UseEmailText becomes False and the earlier EmailText stays as it was.
        If CType(GetMessageCheckBox(Me), uctGroupCheck)(False) AndAlso Me.txtMessage.Text.Trim() <> "" Then
            _comodFiles.LocOpts.Roster.UseEmailText = True
            _comodFiles.LocOpts.Roster.EmailText = Me.txtMessage.Text
        Else
            _comodFiles.LocOpts.Roster.UseEmailText = False
        End If

        SaveLocalOptions(Me)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns at once while a load is running, so the picker changing during a load cannot start a
    ''' second one.
    ''' </summary>
    Public Sub cboRoster_SelectedIndexChanged(sender As Object, e As EventArgs)
        Dim StartDate As Date
        Dim IsEvenWeek As Boolean
        Dim Roster As clRoster
        Dim RosterV1 As APIBase.Core.Roster
        Dim RosterV2 As WAPI.Core.Roster

        If _isLoadingRoster Then
            Exit Sub
        End If

        _isLoadingRoster = True
        StartDate = CDate(Me.cboRoster.SelectedItem)
        IsEvenWeek = False

        ' In week-by-week mode on a fortnightly roster with more than one entry, an even index
        ' marks the second week. The load then starts 7 days before the selected date, at the
        ' fortnight's start; index 1 loads from the selected date unchanged.
        If Me.chkWeekByWeek.Checked Then
            If _comodFiles.GarviDex.FortnightlyRoster Then
                IsEvenWeek = Me.cboRoster.Items.Count > 1 AndAlso Me.cboRoster.SelectedIndex Mod 2 = 0
            End If

            If IsEvenWeek Then
                StartDate = StartDate.AddDays(-7)
            End If
        End If

        Roster = New clRoster
        RosterV1 = New APIBase.Core.Roster
        RosterV2 = New WAPI.Core.Roster
        ' _currentRoster is Nothing for the whole load and is set only after PrepareRosterForEmail
        ' has run.
        _currentRoster = Nothing

        _comodSerialise.ReadRoster(Nothing, StartDate, App.RosterHelpers.CurrentStaff, _comodFiles.StaffAPI,
                                   RosterV1, Nothing, Nothing, RosterV2, Roster, False, False, False, True, True, False)

        ' The roster filled by ReadRoster is replaced by one converted from RosterV2 for printing.
        Roster = RosterUtilsv2_0.modAPIRosterv2_0.ConvertToclRosterForPrinting(StartDate, RosterV2)
        PrepareRosterForEmail(StartDate, Roster, Me.chkWeekByWeek.Checked, IsEvenWeek, ListOfChangedStaffCodes)

        _currentRoster = Roster
        _isLoadingRoster = False
    End Sub

    ''' <summary>
    ''' Resets the grid to no columns and just the header row, read-only apart from the first
    ''' column. It then adds nine columns in a fixed order; the first three start visible and the
    ''' other six are hidden.
    ''' </summary>
    Public Sub SetupGrdMain()
        Dim grd As C1FlexGridBase = GetMainGrid(Me)
        Dim col As Column

        grd.Cols.Count = 0
        grd.Rows.Count = 1
        grd.AllowEditing = False

        col = grd.Cols.Add()
        col.Caption = StringTable.StringTable.GetMessageText(320574)
        col.Name = StringTable.StringTable.GetMessageText(320574)
        col.DataType = Type.GetTypeFromHandle(Generated.ModuleTokenResolver.GetTypeHandleByToken(16777221))
        col.AllowEditing = True

        col = grd.Cols.Add()
        col.Caption = StringTable.StringTable.GetMessageText(29224)
        col.Name = GetResourceObject(29224)
        col.DataType = Type.GetTypeFromHandle(Generated.ModuleTokenResolver.GetTypeHandleByToken(16777226))

        col = grd.Cols.Add()
        col.Caption = GetResourceObject(302606)
        col.Name = GetResourceObject(302606)
        col.DataType = Type.GetTypeFromHandle(Generated.ModuleTokenResolver.GetTypeHandleByToken(16777226))

        col = grd.Cols.Add()
        col.Caption = GetResourceObject(768174)
        col.Name = GetResourceObject(768174)
        col.DataType = Type.GetTypeFromHandle(Generated.ModuleTokenResolver.GetTypeHandleByToken(16777221))
        col.Visible = False

        col = grd.Cols.Add()
        col.Caption = GetResourceObject(67442)
        col.Name = GetResourceObject(67442)
        col.DataType = Type.GetTypeFromHandle(Generated.ModuleTokenResolver.GetTypeHandleByToken(16777226))
        col.Visible = False

        col = grd.Cols.Add()
        col.Caption = GetResourceObject(101256)
        col.Name = GetResourceObject(101256)
        col.DataType = Type.GetTypeFromHandle(Generated.ModuleTokenResolver.GetTypeHandleByToken(16777226))
        col.Visible = False

        col = grd.Cols.Add()
        col.Caption = GetResourceObject(768198)
        col.Name = StringTable.StringTable.GetMessageText(768198)
        col.DataType = Type.GetTypeFromHandle(Generated.ModuleTokenResolver.GetTypeHandleByToken(16777237))
        col.Visible = False

        col = grd.Cols.Add()
        col.Caption = GetResourceObject(768214)
        col.Name = GetResourceObject(768214)
        col.DataType = Type.GetTypeFromHandle(Generated.ModuleTokenResolver.GetTypeHandleByToken(16777220))
        col.Visible = False

        col = grd.Cols.Add()
        col.Caption = StringTable.StringTable.GetMessageText(768246)
        col.Name = GetResourceObject(768246)
        col.DataType = Type.GetTypeFromHandle(Generated.ModuleTokenResolver.GetTypeHandleByToken(16777237))
        col.Visible = False

        ' The third column is found by name and shown only when departments are in use.
        grd.Cols(CStr(GetResourceObject(302606))).Visible = _comodFiles.Depts.Use
    End Sub

End Class


End Namespace
