' Fills the notes grid with either the staff table or the department table, chosen by the
' note-to-staff radio button, and hides rows that do not fit the selected notes tab. Rows found in
' _excludedNoteTypes (staff) or _emailAddresses (departments) get the flag column set. The flagged
' rows are then counted into the count label. RefreshNotesOnShow clears those two sets before
' reloading, while OnNotesTabEntered keeps them. The file also loads portal notes into the notes
' list view and collects distinct portal users for a site code.
Imports C1.Win.C1FlexGrid
Imports StringTable.StringTable
Imports WelroDex.Cloud.Session
Imports WelroDex.SportalRestAPI

Namespace WelroDex
Partial Public Class frmNewLookMessageCentre
    Inherits System.Windows.Forms.Form

    Public Sub LoadNotesDeptOrStaff()

        Dim RowCount As Integer
        Dim CurrentRow As Row
        Dim CurrentValue As String
        Dim Mode As enTabs
        Dim CurrentDept As String
        Dim DeptMembers As List(Of String)
        Dim DeptMode As enTabs

        ' With no selected staff member the method returns before touching the grid.
        If IsNothing(_selectedStaff) Then Exit Sub

        ' Redraw is switched off for the bulk changes below and switched back on at the end, so
        ' the two must stay paired.
        GetNotesGrid(Me).Redraw = False

        If GetNoteToStaffRadio(Me).Checked Then

            ' do the staff table
            With GetNotesGrid(Me)
                .AllowEditing = False
                .DataSource = _staffTable
                .Cols(GetMessageText(67442)).Visible = False
                .Cols(GetMessageText(101256)).Visible = False
                .Cols(GetMessageText(277082)).Visible = False
                .Cols(GetMessageText(337080)).Visible = False
                .Cols(GetMessageText(886662)).Visible = False
                .Cols(GetMessageText(886686)).Visible = False
                .Cols(GetMessageText(886726)).Visible = False
                .AutoSizeCols()
            End With

            ' The loop starts after the fixed header rows so only data rows are handled.
            For RowCount = GetNotesGrid(Me).Rows.Fixed To nlGrdStaff.Rows.Count - 1

                CurrentRow = nlGrdStaff.Rows(RowCount)
                ' Visibility is reset on each pass so filtering from an earlier tab does not carry
                ' over; tabs not listed below leave the row shown.
                CurrentRow.Visible = True
                CurrentValue = CStr(CurrentRow(GetMessageText(67442)))

                Mode = CType(GetNotesTabs(Me).SelectedIndex, enTabs)
                Select Case Mode

                    Case enTabs.Time_Clocking_Notes
                        CurrentRow.Visible = True

                    Case enTabs.Staff_Portal_Notifications
                        ' Only staff whose boolean column is True stay visible on this tab.
                        CurrentRow.Visible = CBool(CBool(CurrentRow(GetMessageText(886726))))

                    Case enTabs.Mobile_Clocking_Notes
                        CurrentRow.Visible = CBool(CBool(CurrentRow(GetMessageText(886686))))

                End Select

                ' The flag is only ever set to True here, never cleared, so it reflects the set
                ' only after a fresh bind of the data source.
                If _excludedNoteTypes.Contains(CurrentValue) Then
                    CurrentRow(GetMessageText(320574)) = True
                End If

            Next

        Else

            ' do the department table
            With GetNotesGrid(Me)
                .AllowEditing = False
                .DataSource = _departmentTable
                .AutoSizeCols()
            End With

            For RowCount = GetNotesGrid(Me).Rows.Fixed To GetNotesGrid(Me).Rows.Count - 1

                CurrentRow = GetNotesGrid(Me).Rows(RowCount)
                CurrentRow.Visible = True
                CurrentDept = CStr(CurrentRow(GetMessageText(44968)))

                ' Departments missing from _departmentGroups stay visible and are never flagged.
                If _departmentGroups.ContainsKey(CurrentDept) Then

                    DeptMembers = _departmentGroups(CurrentDept)

                    DeptMode = CType(nssMain.SelectedIndex, enTabs)
                    Select Case DeptMode

                        Case enTabs.Time_Clocking_Notes
                            CurrentRow.Visible = True

                        Case enTabs.Staff_Portal_Notifications
                            ' A department is shown if any member is an active portal user, e.g.
                            ' members {A, B} and active users {B, C} overlap in {B}, so Count is 1
                            ' and the row shows.
                            CurrentRow.Visible = (OverlappingItems(_activePortalUsers, DeptMembers).Count > 0)

                        Case enTabs.Mobile_Clocking_Notes
                            CurrentRow.Visible = (OverlappingItems(_deptNoteNames, DeptMembers).Count > 0)

                    End Select

                    If _emailAddresses.Contains(CurrentDept) Then
                        CurrentRow(GetMessageText(320574)) = True
                    End If

                End If

            Next

        End If

        ' Counts rows whose flag column is True and shows the number with a text suffix.
        Dim FlaggedCount As Integer = Global.GridRowUtilities.GridRowHelper.FindRowsWithColumnFlag(CType(GetNotesGrid(Me), C1FlexGrid), GetMessageText(320574), True).Count
        GetCountLabel(Me).Text = FlaggedCount.ToString() & GetMessageText(305424)

        GetNotesGrid(Me).AutoSizeCols()
        GetNotesGrid(Me).Redraw = True

    End Sub

    ''' <summary>
    ''' Returns the items of List1 that also occur in List2, kept in List1 order with List1
    ''' duplicates, e.g. {A, A, B} against {A} gives {A, A}. Each lookup uses List.Contains, so the
    ''' cost grows with the product of both lengths.
    ''' </summary>
    Public Function OverlappingItems(ByVal List1 As List(Of String), ByVal List2 As List(Of String)) As List(Of String)

        Dim MatchList As List(Of String) = New List(Of String)

        For i As Integer = 0 To List1.Count - 1
            If List2.Contains(List1(i)) Then MatchList.Add(List1(i))
        Next

        Return MatchList

    End Function

    ''' <summary>
    ''' Clears the flagged sets, resets the note index to -1 and the attachment folder, and reloads
    ''' the grid. The date pickers are then set to today and the note inputs emptied.
    ''' </summary>
    Private Sub RefreshNotesOnShow(ByVal sender As Object, ByVal e As System.EventArgs)

        _emailAddresses.Clear()
        _excludedNoteTypes.Clear()
        _selectedNoteIndex = -1
        _attachmentFolder = ""

        LoadNotesDeptOrStaff()

        GetClockNoteStartPicker(Me).Value = Now.Date
        GetClockNoteEndPicker(Me).Value = Now.Date
        GetClockNoteStartPicker(Me).Enabled = True
        GetClockNoteEndPicker(Me).Enabled = True
        GetClockNoteTextBox(Me).Text = ""
        GetRequireEmployeeConfirmCheckBox(Me).Checked = False

        EditNotes()

    End Sub

    ''' <summary>
    ''' Unlike RefreshNotesOnShow, this leaves the flagged sets as they are, so flags survive
    ''' switching tabs.
    ''' </summary>
    Private Sub OnNotesTabEntered(ByVal sender As Object, ByVal e As System.EventArgs)

        GetClockNoteStartPicker(Me).Enabled = True
        GetClockNoteEndPicker(Me).Enabled = True

        LoadNotesDeptOrStaff()
        EditNotes()

    End Sub

    ''' <summary>
    ''' Builds the query from text templates by replacement: the access user, the filter text and
    ''' the user selection fill their placeholders. The note kind is chosen by whether What is the
    ''' staff portal tab.
    ''' </summary>
    Public Sub LoadSportalNotes(ByVal What As enTabs)

        Dim Dt As DataTable
        Dim UserList As List(Of String)
        Dim UserSelection As String
        Dim AccessUser As String

        GetNotesListView(Me).Items.Clear()
        _emailAddresses.Clear()
        _excludedNoteTypes.Clear()

        ' The user selection holds only the current session user.
        UserList = New String() {modSession.Username}.ToList()
        UserSelection = _sqlUtils.MakeSel(UserList)
        AccessUser = CStr(GetUserName(_comodFiles.Access))

        ' Single quotes in inserted values are doubled, the SQL way of escaping a quote inside a
        ' string literal.
        Dt = SportalRestAPI.restModSportal.Get_SportalTable(CStr(ReplaceText(CStr(ReplaceText(GetMessageText(893140) & GetMessageText(896444) &
                                                                               _sqlUtils.Squote(If(What = enTabs.Staff_Portal_Notifications, GetMessageText(560518), GetMessageText(892902))) &
                                                                               GetMessageText(896480),
                                                                               GetMessageText(896538),
                                                                               Replace(AccessUser, "'", "''"))).Replace(GetMessageText(896564), Replace(_filterText, "'", "''")),
                                                              GetMessageText(896594),
                                                              UserSelection)))

        GetNotesTextBox(Me).Text = ""
        GetClockNoteTextBox(Me).Text = ""
        SetTextBoxValue(txtPortalNoteTitle, "")

        EditNotes()

        ' A null or empty table leaves the list view empty.
        If Dt IsNot Nothing AndAlso Dt.Rows.Count > 0 Then

            GetNotesListView(Me).Items.Clear()

            For Each Dr As Object In Dt.Rows

                Dim Formatted As String = ""

                Try
                    ' Each item's text is a formatted column value, a separator and a second
                    ' column. Tag keeps the whole row for later use.
                    Formatted = CStr(FormatValue(Dr(GetMessageText(896616)), GetMessageText(217818)))
                    Formatted &= GetMessageText(5448) & Dr(GetMessageText(56118))

                    Dim Lvi As New ListViewItem
                    Lvi.Text = Formatted
                    Lvi.Tag = Dr
                    lvwNotes.Items.Add(Lvi)
                Catch ex As Exception
                    ' A row that fails is logged and skipped, so the rest of the rows still load.
                    _comodMain.LogError(ex, "")
                End Try

            Next

        End If

    End Sub

    ''' <summary>
    ''' Runs a portal query with the site code substituted, quotes doubled. It returns distinct user
    ''' values in the order first seen, or an empty list when the table is null or has no rows.
    ''' </summary>
    Public Function GetActivePortalUsers(ByVal Sitecode As String) As List(Of String)

        Dim Utils As New Utils
        Dim PortalUsers As New List(Of String)
        Dim dt As DataTable = SportalRestAPI.restModSportal.Get_SportalTable(GetMessageText(896646).Replace(GetMessageText(44198), Replace(Sitecode, "'", "''")))

        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then

            For Each Dr As Object In dt.Rows

                If Not PortalUsers.Contains(CStr(Dr(GetMessageText(45362)))) Then
                    PortalUsers.Add(CStr(Dr(GetMessageText(45362))))
                End If

            Next

        End If

        Return PortalUsers

    End Function

End Class
End Namespace
