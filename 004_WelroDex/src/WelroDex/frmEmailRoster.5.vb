' Handles the OK action of the roster email form: it checks the staff selection and the sender and
' CC addresses, then saves the email options to the local options. It then passes each visible
' flagged grid row to BuildEmailMessages, sends the collected messages, and marks every roster day
' published. Last, it writes the roster back, records the published departments and sends push
' notifications to the flagged staff. Control runs top to bottom, and any failed check, refusal or
' cancel returns False straight away. Along the way it shares the form's PublishedDepartments and
' PublishedStaff lists and the mHours rows, which the grid rows index.
#Region " Imports "

Imports C1.C1Report
Imports System.Data.SqlClient
Imports System.Xml.Serialization
Imports C1.Win.C1FlexGrid
Imports WelroDex.modRosterPublishing
Imports WelroDex.RosterUtilsv2_0
Imports WelroDex.Cloud.Session
Imports MessageDialogs
Imports GridRowUtilities

#End Region

Namespace WelroDex
Partial Public Class frmEmailRoster
    Inherits System.Windows.Forms.Form

#Region " Variables "

#End Region

#Region " Public Functions && Subs "


#End Region

#Region " Protected Functions && Subs "

    ''' <summary>
    ''' True is returned only after WriteRoster succeeds and the publish and push steps have run.
    ''' With no staff selected and the user's consent, the roster is still published even though no
    ''' one is emailed.
    ''' </summary>
    Protected Function ProcessOKClick() As Boolean

        Dim newroster As SolriNia.Core.Roster = Nothing
        Dim oldroster As SolriNia.Core.Roster = Nothing
        Dim newrosterv2 As ObsaTo.Core.Roster = Nothing
        Dim oldrosterv2 As ObsaTo.Core.Roster = Nothing
        Dim RosterData As clRoster = Nothing
        Dim FirstDayPublished As Boolean = False
        Dim NoStaffSelected As Boolean = False
        Dim FromDate As Date

        ' This runs first so the user can choose to publish without emailing. Answering Yes sets
        ' NoStaffSelected, which later skips the second selection check, the row loop, the count
        ' confirmation and the success message.
        If GridRowHelper.FindRowsWithColumnFlag(grdMain, StringTable.StringTable.GetMessageText(320574), True).Count = 0 Then
            Dim Question As String = StringTable.StringTable.GetMessageText(766974)
            If MessageBoxCompat.ShowMessage(Me, Question, MsgBoxStyle.YesNo, StringTable.StringTable.GetMessageText(767178)) <> DialogResult.Yes Then Return False
            NoStaffSelected = True
        End If

        Dim RosterDate As Date = GetRosterStartDate()
        ' For a fortnightly roster emailed week by week, an even combo index moves the start back
        ' seven days. For example, a start date of the 15th with index 0 becomes the 8th, while
        ' index 1 keeps the 15th. IsFirstWeek and FromDate below use the same parity.
        If _comodFiles.GarviDex.FortnightlyRoster = True AndAlso chkWeekByWeek.Checked = True Then
            If cboRoster.SelectedIndex Mod 2 = 0 Then RosterDate = RosterDate.AddDays(-7)
        End If

        Dim Cancelled As Boolean = False
        ' ReadRoster fills both roster formats and RosterData by reference. Everything after this
        ' point relies on newrosterv2 and oldrosterv2 being set when it returns True.
        If _comodSerialise.ReadRoster(Me, RosterDate, App.RosterHelpers.CurrentStaff, _comodFiles.StaffAPI, oldroster, newroster, oldrosterv2, newrosterv2, RosterData, True, False, Cancelled, True, True, False) = False Then
            MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(746760), MsgBoxStyle.OkOnly, Nothing)
            Return False
        End If

        ' Only the first day's earlier Published flag is kept, before every day is set to
        ' published. That flag goes to the push notification at the end. These changes stay in
        ' memory unless WriteRoster runs.
        For DayIndex As Integer = 0 To newrosterv2.Days.Count - 1
            Dim DayKey As Date = newrosterv2.Days.Keys(DayIndex)
            If DayIndex = 0 Then FirstDayPublished = newrosterv2.Days(DayKey).Published
            newrosterv2.Days(DayKey).Published = True
        Next

        Dim Msg As String = StringTable.StringTable.GetMessageText(767216)
        ' A sender address that is blank or only spaces stops the method before any options are
        ' saved.
        If Trim(txtFromEmail.Text) = "" Then
            MessageBoxCompat.ShowMessage(Me, Msg, MsgBoxStyle.OkOnly, Nothing)
            Return False
        End If

        If _comodMain.CheckEmailAddress(txtFromEmail.Text.Trim(), False) = False Then
            MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(767284) & txtFromEmail.Text & StringTable.StringTable.GetMessageText(767328), MsgBoxStyle.OkOnly, Nothing)
            Return False
        End If

        ' The CC field is optional and is checked only when it isn't empty. It uses the flag True,
        ' where the sender check uses False.
        If txtCC.Text <> "" Then
            If _comodMain.CheckEmailAddress(txtCC.Text.Trim(), True) = False Then
                MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(767362) & Trim(txtCC.Text) & StringTable.StringTable.GetMessageText(767402), MsgBoxStyle.OkOnly, Nothing)
                Return False
            End If
        End If

        ' The CC text is normalised so that one separator is replaced by the text also used below
        ' to join the CC onto the sender address.
        txtCC.Text = Strings.Replace(txtCC.Text, StringTable.StringTable.GetMessageText(21468), StringTable.StringTable.GetMessageText(70308))

        ' The options are reloaded before being changed, so WriteLocOpts saves the stored values
        ' plus only the edits made here.
        _comodSerialise.ReadLocOpts(Me, "", "")

        _comodFiles.LocOpts.MyEmailAddress = Trim(txtFromEmail.Text) & If(txtCC.Text <> "", StringTable.StringTable.GetMessageText(70308) & txtCC.Text, "")

        If chkReadReceipt.Checked = True Then _comodFiles.LocOpts.Roster.ReadReceipt = True Else _comodFiles.LocOpts.Roster.ReadReceipt = False
        ' EmailWeekly is updated only for fortnightly rosters. Otherwise it keeps the value just
        ' read.
        If _comodFiles.GarviDex.FortnightlyRoster = True Then
            If chkWeekByWeek.Checked = True Then _comodFiles.LocOpts.Roster.EmailWeekly = True Else _comodFiles.LocOpts.Roster.EmailWeekly = False
        End If

        ' Custom email text is turned on only when the message option is set and the text isn't
        ' blank. Otherwise the stored EmailText is left unchanged but unused.
        If chkMessage(False) AndAlso Trim(txtMessage.Text) <> "" Then
            _comodFiles.LocOpts.Roster.UseEmailText = True
            _comodFiles.LocOpts.Roster.EmailText = txtMessage.Text
        Else
            _comodFiles.LocOpts.Roster.UseEmailText = False
        End If

        WriteLocOpts(Me)

        PublishedDepartments.Clear()

        ' The selection is checked again after the options are saved, so a form without flagged
        ' rows still keeps the user's option changes.
        If NoStaffSelected = False Then
            If GridRowHelper.FindRowsWithColumnFlag(grdMain, StringTable.StringTable.GetMessageText(320574), True).Count = 0 Then
                MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(767476), MsgBoxStyle.OkOnly, Nothing)
                Return False
            End If
        End If

        ' If the roster has changed since it was loaded, rerunning the selection handler reloads
        ' the form. The method then stops so nothing is emailed from stale data.
        If RosterHasChanged(_currentRoster) Then
            cboRoster_SelectedIndexChanged(Me, Nothing)
            MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(767618), MsgBoxStyle.OkOnly, Nothing)
            Return False
        End If

        ' When departments are in use, the chosen departments pass through
        ' FilterDepartmentsForUser before being stored.
        If _comodFiles.Depts.Use Then
            Dim SelectedDepts As New List(Of String)
            For DeptIndex As Integer = 0 To cmbDeptList.SelectedItems.Count - 1
                Dim Dept As String = CStr(cmbDeptList.SelectedItems(DeptIndex))
                SelectedDepts.Add(Dept)
            Next
            PublishedDepartments = App.RosterHelpers.FilterDepartmentsForUser(SelectedDepts)
        End If

        Dim EmailMessages As New List(Of ObsaTo.Core.EmailMessage)
        Dim IsFirstWeek As Boolean = False
        If _comodFiles.GarviDex.FortnightlyRoster = True AndAlso chkWeekByWeek.Checked = True Then
            IsFirstWeek = (cboRoster.SelectedIndex Mod 2 = 0)
        End If

        Dim HasDepartments As Boolean = _comodFiles.GarviDex.Departments.Count > 0
        Dim EmailedStaff As New List(Of String)

        Dim PublicHolidays As ObsaTo.Core.PubHols = Nothing
        ' Public and local holidays are read once and shared by every BuildEmailMessages call.
        PubHolsUtilsv2_0.modAPIPubHolsv2_0.Read(Nothing, modSession.Username, "", Nothing, PublicHolidays, True, False)
        Dim LocalHolidays As ObsaTo.Core.PubHols = Nothing
        LocHolsUtilsv2_0.modAPILocHolsv2_0.Read(Nothing, modSession.Username, Nothing, LocalHolidays, True, False)

        If NoStaffSelected = False Then
            ' The loop starts after the fixed header rows. The hours column holds an index into
            ' mHours.Rows, which gives each row's staff code. PublishedStaff skips codes it
            ' already holds.
            For RowIndex As Integer = grdMain.Rows.Fixed To grdMain.Rows.Count - 1
                If grdMain.Rows(RowIndex).Visible AndAlso CBool(grdMain(RowIndex, StringTable.StringTable.GetMessageText(320574))) Then
                    Dim CellText As String = CStr(grdMain(RowIndex, StringTable.StringTable.GetMessageText(29224)))
                    Dim HoursRow As Object = grdMain(RowIndex, StringTable.StringTable.GetMessageText(767760))
                    Dim StaffCode As String = mHours.Rows(CInt(HoursRow)).StaffCode
                    BuildEmailMessages(PublicHolidays, LocalHolidays, CellText, CInt(HoursRow), EmailMessages, EmailedStaff, IsFirstWeek, HasDepartments)
                    If PublishedStaff.Contains(StaffCode) = False Then PublishedStaff.Add(StaffCode)
                End If
            Next
        End If

        Dim SelectedCount As Integer = GridRowHelper.FindRowsWithColumnFlag(grdMain, StringTable.StringTable.GetMessageText(320574), True).Count
        If NoStaffSelected = False Then
            ' Cancel is the default button, so pressing Enter aborts before anything is sent.
            If MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(767792) & CStr(SelectedCount) & StringTable.StringTable.GetMessageText(767878), MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Cancel Then Return False
        End If

        Dim ErrorMessage As String = ""
        ' Send also runs with an empty list when no staff were chosen. In that case a failure only
        ' shows the error and publishing continues. With staff chosen, a failure stops the method.
        Dim Sent As Boolean = EmailUtilsv2_0.modAPIEmailsv2_0.Send(_comodMain.BridaToAPIv2_0, modSession.Username, EmailMessages, ErrorMessage, 0L)
        If Sent = False Then
            MessageBoxCompat.ShowMessage(Me, ErrorMessage, MsgBoxStyle.OkOnly, Nothing)
            If NoStaffSelected = False Then Return False
        ElseIf NoStaffSelected = False Then
            MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(767912), MsgBoxStyle.OkOnly, Nothing)
        End If

        ' This recomputes the same week-adjusted start date used for ReadRoster, and it is used
        ' for the write and the push notification.
        FromDate = GetRosterStartDate()
        If _comodFiles.GarviDex.FortnightlyRoster = True AndAlso chkWeekByWeek.Checked = True Then
            If cboRoster.SelectedIndex Mod 2 = 0 Then FromDate = FromDate.AddDays(-7)
        End If

        PublishedDepartments.Clear()

        Dim PublishedRoster As ObsaTo.Core.Roster = Nothing
        Dim StartDate As Date = oldrosterv2.StartDate
        Dim EndDate As Date = oldrosterv2.EndDate
        Dim PublishedCopy As ObsaTo.Core.Roster = Nothing
        ' The stored published copy for the old roster's date range is read before WriteRoster
        ' runs. PublishRosterChanges later compares it with newrosterv2.
        modAPIRosterv2_0.ReadPublishedCopy(Nothing, modSession.Username, StartDate, EndDate, PublishedCopy, True, False)
        PublishedRoster = _comodMain.BridatoAPIClone(Of ObsaTo.Core.Roster)(PublishedCopy)

        ' Every department in the new roster is added to PublishedDepts once, so the written
        ' roster records them all as published.
        If _comodFiles.Depts.Use Then
            PublishedDepartments = GetAllDeptsInRoster(newrosterv2)
            For DeptIndex As Integer = 0 To PublishedDepartments.Count - 1
                Dim Dept As String = PublishedDepartments(DeptIndex)
                If newrosterv2.PublishedDepts.Contains(Dept) = False Then newrosterv2.PublishedDepts.Add(Dept)
            Next
        End If

        ' If the write fails, the method returns False, even though emails may already have gone
        ' out.
        If _comodSerialise.WriteRoster(Me, FromDate, oldroster, newroster, True, _comodFiles.StaffAPI, oldrosterv2, newrosterv2, RosterData, True, True, True) = True Then

            ' The department list is rebuilt after the write whether or not departments are in
            ' use, and it feeds both SetPublishedRoster and PublishRosterChanges.
            PublishedDepartments = GetAllDeptsInRoster(newrosterv2)

            SetPublishedRoster(modSession.Username, newrosterv2, PublishedDepartments, Nothing)

            App.RosterHelpers.PublishRosterChanges(PublishedRoster, newrosterv2, PublishedDepartments)

            Dim PushStaff As New List(Of String)
            ' Push targets come from the visible flagged rows through the same mHours lookup.
            ' Unlike PublishedStaff, this list is not checked for duplicates.
            Dim FlaggedRows As List(Of Row) = GridRowHelper.FindRowsWithColumnFlag(grdMain, StringTable.StringTable.GetMessageText(320574), True)
            For Each FlaggedRow As Row In FlaggedRows
                If FlaggedRow.Visible Then
                    Dim StaffCode As String = mHours.Rows(CInt(FlaggedRow(StringTable.StringTable.GetMessageText(767760)))).StaffCode
                    PushStaff.Add(StaffCode)
                End If
            Next

            SendPushNotificationRosterPublished(modSession.Username, FromDate, _comodFiles.GarviDex.FortnightlyRoster, FirstDayPublished, RosterPushWhat.Staff, PushStaff)

        Else
            Return False
        End If

        Return True

    End Function

#End Region

#Region " Control Events "

#End Region

End Class
End Namespace
