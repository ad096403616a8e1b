' Saves a message-centre note to the portal database from the form's controls and can queue a
' matching push notification. SaveSportalNotes checks the date range and title, then gathers staff
' codes or departments from the flagged rows of nlGrdStaff. It builds one batched SQL string from
' string-table templates and hands it to RunSportalSql. It may then call
' PushNotificationSender.SaveNotificationUpdate, and finally confirms and calls
' InitialiseMessageCentre to reload the form.
Imports WelroDex.Cloud.Session
Imports WelroDex.MessageBox
Imports NotificationSync
Imports MessageDialogs
Imports GridRowUtilities

Namespace WelroDex
Partial Public Class frmNewLookMessageCentre
    Inherits Form

#Region "Declarations"

#End Region

#Region "Private Methods"

    Public Sub SaveSportalNotes()
        Dim departments As List(Of String)
        Dim staffCodes As List(Of String)
        Dim selectedStaff As List(Of String)
        Dim sql As String
        Dim targets As List(Of String)
        Dim section As String
        Dim noteType As String
        Dim title As String
        Dim note As String
        Dim insertbit As String
        Dim recipients As List(Of String) = Nothing
        Dim id As PushNotificationSender.RecipientScope
        Dim noteText As String
        Dim s As String
        Dim department As String
        Dim staffCode As String
        Dim rowDepartment As String

        ' Only the date parts are compared, so a start later in the day than the end on the same
        ' day still passes. Each failed check returns before anything is written.
        If dtClockNoteStart.Value.Date > dtClockNoteEnd.Value.Date Then
            modMessageBox.Show(Me, StringTable.StringTable.GetMessageText(888488), StringTable.StringTable.GetMessageText(888594), MessageBoxButtons.OK)
            Return
        End If

        If Trim(txtPortalNoteTitle.Text) = "" Then
            MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(888634), MsgBoxStyle.OkOnly, Nothing)
            txtPortalNoteTitle.Select()
            Return
        End If

        departments = New List(Of String)
        staffCodes = New List(Of String)
        selectedStaff = New List(Of String)

        If rdNoteToStaff.Checked Then
            ' Staff mode: each flagged row supplies a staff code and its department, read through
            ' column names taken from the string table.
            For Each row As C1.Win.C1FlexGrid.Row In GridRowHelper.FindRowsWithColumnFlag(nlGrdStaff, StringTable.StringTable.GetMessageText(320574), True)
                staffCode = CStr(row(StringTable.StringTable.GetMessageText(537026)))
                rowDepartment = CStr(row(StringTable.StringTable.GetMessageText(101256)))
                staffCodes.Add(staffCode)
                ' Every flagged row adds to staffCodes, duplicates included.
                ' selectedStaff keeps each code once, and only when its department is in
                ' _departmentList.
                If _departmentList.Contains(rowDepartment) Then
                    If Not selectedStaff.Contains(staffCode) Then
                        selectedStaff.Add(staffCode)
                    End If
                End If
            Next
        Else
            ' Department mode: each flagged row's department is kept, and that department's
            ' members from _departmentGroups are merged in without repeats. For example, flagged
            ' rows A and B with groups A={x,y} and B={y,z} give departments A,B and staffCodes
            ' x,y,z. A department missing from the dictionary adds no staff.
            For Each row As C1.Win.C1FlexGrid.Row In GridRowHelper.FindRowsWithColumnFlag(nlGrdStaff, StringTable.StringTable.GetMessageText(320574), True)
                department = CStr(row(StringTable.StringTable.GetMessageText(44968)))
                departments.Add(department)
                If _departmentGroups.ContainsKey(department) Then
                    If _departmentGroups(department).Count > 0 Then
                        For j As Integer = 0 To _departmentGroups(department).Count - 1
                            staffCode = _departmentGroups(department)(j)
                            If Not staffCodes.Contains(staffCode) Then
                                staffCodes.Add(staffCode)
                            End If
                        Next
                    End If
                End If
            Next
        End If

        sql = ""
        ' When an attachment folder is set, three statement fragments, each ending with the quoted
        ' folder, start the batch ahead of the inserts.
        If _attachmentFolder <> "" Then
            sql = StringTable.StringTable.GetMessageText(888704) & _sqlUtils.Squote(_attachmentFolder)
            sql = sql & StringTable.StringTable.GetMessageText(888806) & _sqlUtils.Squote(_attachmentFolder)
            sql = sql & StringTable.StringTable.GetMessageText(888894) & _sqlUtils.Squote(_attachmentFolder)
        End If

        ' In staff mode there is one target per flagged row: that row's staff code.
        targets = staffCodes
        section = StringTable.StringTable.GetMessageText(50742)
        If rdNoteToDepartment.Checked Then
            targets = departments
            section = StringTable.StringTable.GetMessageText(5324)
        End If

        ' Tab index 4 of nssMain selects the second note type; every other tab uses the first.
        If nssMain.SelectedIndex = 4 Then
            noteType = StringTable.StringTable.GetMessageText(560466)
        Else
            noteType = StringTable.StringTable.GetMessageText(560518)
        End If

        ' Title and note are escaped once here and then quoted again for each placeholder below.
        ' The note body is converted to HTML before it is escaped.
        title = _sqlUtils.EscapeSql(txtPortalNoteTitle.Text)
        s = CStr(ConvertTextToHtml(_sqlUtils, txtClockNote.Text))
        note = _sqlUtils.EscapeSql(s)

        ' For each target, a fresh copy of the insert template has its placeholders replaced, and
        ' the statements are joined with a string-table separator, so all rows reach RunSportalSql
        ' in a single call. With no targets, the batch holds only the attachment fragments or is
        ' empty.
        For i As Integer = 0 To targets.Count - 1
            insertbit = StringTable.StringTable.GetMessageText(889000)
            insertbit = insertbit.Replace(StringTable.StringTable.GetMessageText(44198), _sqlUtils.Squote(modSession.Username))
            insertbit = insertbit.Replace(StringTable.StringTable.GetMessageText(889980), _sqlUtils.Squote(targets(i)))
            insertbit = insertbit.Replace(StringTable.StringTable.GetMessageText(890006), _sqlUtils.Squote(noteType))
            insertbit = insertbit.Replace(StringTable.StringTable.GetMessageText(890028), _sqlUtils.Squote(section))
            insertbit = insertbit.Replace(StringTable.StringTable.GetMessageText(890052), _sqlUtils.Squote(GetUserName(_comodFiles.Access) & StringTable.StringTable.GetMessageText(33444) & _filterText))
            insertbit = insertbit.Replace(StringTable.StringTable.GetMessageText(890078), _sqlUtils.Squote(dtClockNoteStart.Value.ToString(StringTable.StringTable.GetMessageText(12760))))
            insertbit = insertbit.Replace(StringTable.StringTable.GetMessageText(890110), _sqlUtils.Squote(dtClockNoteEnd.Value.ToString(StringTable.StringTable.GetMessageText(12760))))
            insertbit = insertbit.Replace(StringTable.StringTable.GetMessageText(890138), _sqlUtils.Squote(title))
            insertbit = insertbit.Replace(StringTable.StringTable.GetMessageText(890166), _sqlUtils.Squote(note))
            sql = sql & StringTable.StringTable.GetMessageText(12150) & insertbit
        Next

        RunSportalSql(sql)

        If nlchkSendTomobiles.Visible AndAlso nlchkSendTomobiles.Checked Then
            recipients = New List(Of String)
            id = PushNotificationSender.RecipientScope.Groups
            ' CDbl needs section to parse as a number, or it throws. A value of 0 sends to
            ' departments with Groups scope, and 1 sends to selectedStaff with Sites scope. Any
            ' other value keeps Groups scope with an empty recipient list.
            If CDbl(section) = 0 Then
                id = PushNotificationSender.RecipientScope.Groups
                recipients = departments
            ElseIf CDbl(section) = 1 Then
                id = PushNotificationSender.RecipientScope.Sites
                recipients.Clear()
                recipients.AddRange(selectedStaff)
            End If
            noteText = txtClockNote.Text
            ' The push gets the raw note text rather than the HTML form. Its end is one day after
            ' the end date, so a note whose start and end fall on the same day has a one-day
            ' window.
            PushNotificationSender.SaveNotificationUpdate(modSession.Username, CStr(GetUserName(_comodFiles.Access)), dtClockNoteStart.Value.Date, dtClockNoteEnd.Value.Date.AddDays(1), title, noteText, id, recipients, PushNotifications.UpdateActions.Update, False)
        End If

        MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(890188), MsgBoxStyle.OkOnly, Nothing)
        ' Reloading resets the form. retCancelled is cleared only on this path, after the save and
        ' the optional push have run.
        InitialiseMessageCentre()
        retCancelled = False
    End Sub

#End Region

End Class
End Namespace
