' Lists the non-payroll staff in a sortable list view and lets the user create, edit or
' bulk-update them. LoadStaff fills two staff lists when the form becomes visible, and
' UpdateStaffListView rebuilds every row from the second list. The editor dialogs and the
' department roster dialog call back into the form through the two implemented interfaces: one
' checks that a name is not a duplicate, the other applies bulk department and pay-group changes.
' After each change, the list is redrawn and the edited person is reselected by name, using the
' column indices that LoadStaff records.
Imports System.IO
Imports System.Text
Imports ObsaTo.Core
Imports WelroDex.StaffUtilsv2_0
Imports WelroDex.StaffUtilsv2_0._StaffListItem
Imports WelroDex.EmailUtilsv2_0

Namespace WelroDex
''' <summary>
''' Acts as the parent of the staff editor dialogs and as the staff selector of the department
''' roster dialog, so both can call back into this form.
''' </summary>
Public Class frmStaffNonPayroll_API
    Implements frmStaffEdit_API.iParent
    Implements ExternalHosting.DepartmentRosterForm.IStaffSelector

    ''' <summary>
    ''' Column indices of the surname and first name. LoadStaff sets them to match the
    ''' ShowSurnameLast option, and UpdateStaffListView uses them to find the row to reselect. Both
    ''' are 0 until the first load has finished.
    ''' </summary>
    Private miSurnameCol As Integer
    Private miFirstNameCol As Integer
    ''' <summary>
    ''' Filled together with mL2StaffList by ReadStaffAPI2_0 and written back with it. Display and
    ''' edits in this form use only mL2StaffList.
    ''' </summary>
    Private mLStaffList As StaffList
    Private mL2StaffList As StaffList
    ''' <summary>
    ''' Set once loading has run, whether it succeeded or closed the form.
    ''' </summary>
    Protected mbFormShown As Boolean

    ''' <summary>
    ''' Fills one list row from a staff item. The row Tag holds the staff Code, which later lookups
    ''' in mL2StaffList rely on.
    ''' </summary>
    Private Sub UpdateStaffListItem(ByRef lviNewLVItem As ListViewItem, ByVal clNewStaff As StaffListItem)
        Dim sDepts As String
        Dim lDepts As APIUnorderedUniqueList(Of String)
        Dim iCount2 As Integer
        Dim sBaseRate As Single

        With clNewStaff

            lviNewLVItem.Tag = .Code

            ' *** NB *** there must be no blank subitems
            Do While lviNewLVItem.SubItems.Count < lvwStaff.Columns.Count
                lviNewLVItem.SubItems.Add("")
            Loop

            ' Name order follows the same option that LoadStaff uses to title columns 0 and 1.
            If _comodFiles.LocOpts.ShowSurnameLast Then
                lviNewLVItem.Text = .FirstName
                lviNewLVItem.SubItems(1).Text = .Surname
            Else
                lviNewLVItem.Text = .Surname
                lviNewLVItem.SubItems(1).Text = .FirstName
            End If

            ' concatenate all the departments
            sDepts = ""

            ' Departments come from the site entry keyed by the logged-in user name and are joined
            ' with a separator from the string table. For example, two departments give "first",
            ' separator, "second". An empty list leaves the column blank.
            lDepts = clNewStaff.SiteInfo(Cloud.Session.modSession.Username).Departments

            For iCount2 = 0 To lDepts.Count - 1
                If sDepts <> "" Then
                    sDepts = sDepts & StringTable.StringTable.GetMessageText(16830)
                End If
                sDepts = sDepts & lDepts.Item(iCount2)
            Next iCount2

            lviNewLVItem.SubItems(2).Text = sDepts
            lviNewLVItem.SubItems(3).Text = .PayGroup

            ' The base hourly rate is evaluated at the current time. It is computed even when the
            ' user may not see it.
            sBaseRate = modAPIStaffListItem.GetBaseHourlyRate(clNewStaff, Now, _comodFiles.PayLevels, _comodFiles.GarviDex, _comodFiles.PayLevelAutoAdjust, False, "")

            If _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) Then
                lviNewLVItem.SubItems(4).Text = Format(sBaseRate, StringTable.StringTable.GetMessageText(4932))
            Else
                lviNewLVItem.SubItems(4).Text = ""
            End If

            ' Terminated staff are greyed. The date is written only under the same condition that
            ' makes UpdateStaffListView add column 5.
            If .TerminationDate.Set Then
                lviNewLVItem.BackColor = Color.LightGray
                If AppSettings.ControlHelpers.CaptureInProgress AndAlso chkShowTerm.Checked Then
                    lviNewLVItem.SubItems(5).Text = Format(.TerminationDate.Value, StringTable.StringTable.GetMessageText(131112))
                End If
            End If

        End With
    End Sub

    ''' <summary>
    ''' Empty hook that UpdateStaffListView calls after the column set may have changed, so a
    ''' derived form can resize columns.
    ''' </summary>
    Protected Overridable Sub SizeStaffListColumns()
    End Sub

    ''' <summary>
    ''' Rebuilds the whole list from mL2StaffList. If a first name or surname is given, the matching
    ''' row is selected and scrolled to the top.
    ''' </summary>
    Private Sub UpdateStaffListView(Optional ByVal FirstName As String = "", Optional ByVal Surname As String = "")
        Dim curRow As Integer
        Dim lastRow As Integer
        Dim iCount As Integer
        Dim iMaxCount As Integer
        Dim lviNewLVItem As ListViewItem

        lvwStaff.Items.Clear()

        ' Adds or removes the termination date column, keyed by a string-table text, so that the
        ' column exists exactly when capture is in progress and terminated staff are shown.
        If AppSettings.ControlHelpers.CaptureInProgress AndAlso chkShowTerm.Checked Then
            If lvwStaff.Columns.ContainsKey(StringTable.StringTable.GetMessageText(433020)) = False Then
                lvwStaff.Columns.Add(StringTable.StringTable.GetMessageText(433020), StringTable.StringTable.GetMessageText(320686))
            End If
        Else
            If lvwStaff.Columns.ContainsKey(StringTable.StringTable.GetMessageText(433020)) Then
                lvwStaff.Columns.RemoveByKey(StringTable.StringTable.GetMessageText(433020))
            End If
        End If

        SizeStaffListColumns()

        lastRow = mL2StaffList.Items.Count - 1

        For curRow = 0 To lastRow
            ' Only items flagged as non-payroll are listed. Terminated ones are also skipped
            ' unless the checkbox is ticked.
            If mL2StaffList.Items(curRow).IsNonPayroll = False Then
                Continue For
            End If
            If chkShowTerm.Checked = False AndAlso modAPIStaffListItem.IsTerminated(mL2StaffList.Items(curRow)) Then
                Continue For
            End If
            lviNewLVItem = lvwStaff.Items.Add("")
            UpdateStaffListItem(lviNewLVItem, mL2StaffList.Items(curRow))
        Next

        ' Assigning a new comparer re-sorts the list, so each rebuild returns to ordering by
        ' column 0.
        lvwStaff.ListViewItemSorter = New ListViewItemComparer(0)

        ' select the staff member that was just created or edited
        If FirstName <> "" OrElse Surname <> "" Then
            iMaxCount = lvwStaff.Items.Count - 1
            For iCount = 0 To iMaxCount
                ' Both names must match exactly, case included. Only the first match is selected.
                If lvwStaff.Items(iCount).SubItems(miFirstNameCol).Text = FirstName AndAlso lvwStaff.Items(iCount).SubItems(miSurnameCol).Text = Surname Then
                    lvwStaff.Items(iCount).Selected = True
                    lvwStaff.TopItem = lvwStaff.Items(iCount)
                    Exit For
                End If
            Next
        End If

        ' The total counts the visible rows only, after both filters.
        lblTotalStaff.Text = CStr(lvwStaff.Items.Count)

    End Sub

    ''' <summary>
    ''' Returns an empty string when the name may be used, otherwise a message. An empty name is
    ''' rejected at once.
    ''' </summary>
    Public Function ExtCheckUpdateOK(ByVal FullSiteName As String, ByVal FullName As String, ByVal Creating As Boolean) As String Implements frmStaffEdit_API.iParent.ExtCheckUpdateOK
        Dim lvw As ListView
        Dim iCount As Integer
        Dim iMaxCount As Integer
        Dim sFullName As String

        If FullName = "" Then
            Return StringTable.StringTable.GetMessageText(433060)
        End If

        lvw = lvwStaff

        iMaxCount = lvw.Items.Count - 1
        For iCount = 0 To iMaxCount
            ' Builds each row's name as column 1, a space, then column 0. If either column is
            ' blank, the other is used alone. For example, column 0 "X" and column 1 "Y" give "Y
            ' X".
            sFullName = ""
            If lvw.Items(iCount).SubItems(1).Text = "" Then
                sFullName = lvw.Items(iCount).Text
            ElseIf lvw.Items(iCount).Text <> "" Then
                sFullName = lvw.Items(iCount).SubItems(1).Text & " " & lvw.Items(iCount).Text
            Else
                sFullName = lvw.Items(iCount).SubItems(1).Text
            End If
            ' The comparison ignores case. When creating, any match is a clash. When editing, a
            ' match on the focused row is the record being edited, so it is skipped.
            If UCase(FullName) = UCase(sFullName) Then
                If Creating = True Then
                    Return StringTable.StringTable.GetMessageText(433192) & sFullName & StringTable.StringTable.GetMessageText(34868)
                Else
                    If iCount = lvw.FocusedItem.Index Then
                        Continue For
                    Else
                        Return StringTable.StringTable.GetMessageText(433192) & sFullName & StringTable.StringTable.GetMessageText(34868)
                    End If
                End If
            End If
        Next

        Return ""
    End Function

    '
    ' stub - the user has asked to create a staff member
    '
    Private Sub btnCreate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCreate.Click
        Dim sID As String
        Dim sID2 As String
        Dim clSDLI As StaffDetailListItem
        Dim clSDLI2 As StaffDetailListItem
        Dim clNewStaff As StaffListItem
        Dim clNewStaff2 As StaffListItem
        Dim f As frmStaffEdit_API
        Dim sDetail As String
        Dim clPayDetails As PayDetails

        ' The logged-in user name serves as the ID for reading pay details and is passed to the
        ' editor.
        sID = Cloud.Session.modSession.Username
        clNewStaff = New StaffListItem
        clNewStaff2 = New StaffListItem
        clSDLI = New StaffDetailListItem
        clSDLI2 = New StaffDetailListItem
        sDetail = ""
        sID2 = ""
        clPayDetails = New PayDetails
        _comodSerialise.ReadPayDetailsAPI2_0(Me, sID, Nothing, clPayDetails, True)

        ' The new-look editor receives the two detail items, while the classic editor receives
        ' Nothing for them. Both get the shared mL2StaffList.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            f = New frmNewLookStaffEdit_API(clNewStaff, clNewStaff2, clSDLI, clSDLI2, mL2StaffList, sDetail, sID2, False, Me, sID, sID, True, False, clPayDetails)
        Else
            f = New frmStaffEdit_API(clNewStaff, clNewStaff2, Nothing, Nothing, mL2StaffList, sDetail, sID2, False, Me, sID, sID, True, False, clPayDetails)
        End If
        f.ShowDialog(Me)

        ' The list is rebuilt only if the dialog was not cancelled, and the returned names select
        ' the new row.
        If Not f.retCancelled Then
            UpdateStaffListView(f.retFirstName, f.retSurname)
        End If
        f.Dispose()

        ' Controls are re-enabled after the dialog closes, whether or not it was cancelled.
        _comodLockForm.ForceReEnableControls(Nothing)
    End Sub

    '
    ' stub - the user wants to edit a staff member
    '
    Private Sub btnEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        EditSelectedStaff()
    End Sub

    ''' <summary>
    ''' While capture is in progress, a waiting overlay on the parent form covers the whole edit.
    ''' </summary>
    Private Sub EditSelectedStaff()
        If AppSettings.ControlHelpers.CaptureInProgress Then
            Using frmWait As New AppSettings.ControlHelpers.WaitingOverlay(Me.ParentForm)
                ShowStaffEdit()
            End Using
        Else
            ShowStaffEdit()
        End If
    End Sub

    Private Sub ShowStaffEdit()
        Dim sID As String   ' The ID of the currently logged on person
        Dim sCode As String
        Dim clStaff As StaffListItem
        Dim clStaff2 As StaffListItem
        Dim clSDLI As StaffDetailListItem
        Dim clSDLI2 As StaffDetailListItem
        Dim f As frmStaffEdit_API
        Dim fnew As frmNewLookStaffEdit_API
        Dim sFirstName As String
        Dim sSurname As String
        Dim sDetail As String
        Dim sDetail2 As String
        Dim clPayDetails As PayDetails
        Dim bCancelled As Boolean

        ' Only the first selected row is edited, even if double-click is used with several rows
        ' selected.
        If lvwStaff.SelectedItems.Count <= 0 Then Exit Sub

        With lvwStaff.SelectedItems(0)
            ' The row Tag holds the staff Code, which is parsed with CLng to read the full record.
            sCode = CStr(lvwStaff.SelectedItems(0).Tag)

            sID = Cloud.Session.modSession.Username
            clPayDetails = New PayDetails
            _comodSerialise.ReadPayDetailsAPI2_0(Me, sID, Nothing, clPayDetails, True)

            clStaff = New StaffListItem
            clStaff2 = New StaffListItem
            clSDLI = New StaffDetailListItem
            clSDLI2 = New StaffDetailListItem
            sDetail = ""
            sDetail2 = ""

            ' Reads the full record and details into fresh objects. Controls are re-enabled only
            ' when this read succeeds.
            If modAPIStaffv2_0.Read(Me, sID, CLng(sCode), clStaff, clStaff2, _comodFiles.Access.AllowedPayrollOrHR(), clSDLI, clSDLI2, sDetail, sDetail2, False) Then

                ' The editor opens only if the code is also found in mL2StaffList.
                If modAPIStaffv2_0.IndexOf(mL2StaffList, CStr(.Tag), True) <> -1 Then
                    sFirstName = ""
                    sSurname = ""

                    If AppSettings.ControlHelpers.CaptureInProgress Then
                        Using frmWait As New AppSettings.ControlHelpers.WaitingOverlay(Me)
                            fnew = New frmNewLookStaffEdit_API(clStaff, clStaff2, clSDLI, clSDLI2, mL2StaffList, sDetail, sDetail2, True, Me, sID, sID, True, False, clPayDetails)
                            fnew.StartPosition = FormStartPosition.CenterParent
                            fnew.ShowDialog(Me)
                            bCancelled = fnew.retCancelled
                            sFirstName = fnew.retFirstName
                            sSurname = fnew.retSurname
                            fnew.Dispose()
                        End Using
                    Else
                        f = New frmStaffEdit_API(clStaff, clStaff2, Nothing, Nothing, mL2StaffList, sDetail, sDetail2, True, Me, sID, sID, True, False, clPayDetails)
                        f.ShowDialog(Me)
                        bCancelled = f.retCancelled
                        sFirstName = f.retFirstName
                        sSurname = f.retSurname
                        f.Dispose()
                    End If

                    ' read the entire list anew rather than updating the row here
                    If bCancelled = False Then
                        UpdateStaffListView(sFirstName, sSurname)
                    End If
                End If

                _comodLockForm.ForceReEnableControls(Nothing)
            End If
        End With

    End Sub

    Private Sub lvwStaff_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvwStaff.ColumnClick
        ' Sorts by the clicked column, always ascending. Clicking the same column again does not
        ' reverse the order.
        lvwStaff.ListViewItemSorter = New ListViewItemComparer(e.Column)
    End Sub

    Private Sub lvwStaff_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwStaff.DoubleClick
        EditSelectedStaff()
    End Sub

    Private Sub btnSetSelected_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSetSelected.Click
        ' The roster dialog calls ExtStaffSetSelected on this form with the user's choices.
        Call New ExternalHosting.DepartmentRosterForm(Me).ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Applies a pay group and one added or removed department to every selected row. An empty
    ''' argument means no change for that setting.
    ''' </summary>
    Public Sub ExtStaffSetSelected(ByVal AddDepartment As String, ByVal RemoveDepartment As String, ByVal PayGroupName As String) Implements ExternalHosting.DepartmentRosterForm.IStaffSelector.ExtStaffSetSelected
        Dim iFixed As Integer
        Dim clBackup As StaffList
        Dim iCount As Integer
        Dim iMaxCount As Integer
        Dim sCode As String
        Dim iIndex As Integer
        Dim sID As String
        Dim clMessage As EmailMessage
        Dim sStaffJSON As String
        Dim sDeptsJSON As String

        iMaxCount = lvwStaff.SelectedItems.Count - 1
        For iCount = 0 To iMaxCount
            sCode = CStr(lvwStaff.SelectedItems(iCount).Tag)
            ' Rows whose code is no longer in mL2StaffList are skipped.
            iIndex = modAPIStaffv2_0.IndexOf(mL2StaffList, sCode, True)
            If iIndex = -1 Then Continue For

            With mL2StaffList.Items(iIndex)
                If PayGroupName <> "" Then
                    .PayGroup = PayGroupName
                End If

                If AddDepartment <> "" Then
                    ' Adding is skipped when the person is already in the department, and removing
                    ' only happens when they are in it, so no duplicates are created and no
                    ' missing entry is removed.
                    If Not modAPIStaffListItem.IsInDepartment(mL2StaffList.Items(iIndex), Cloud.Session.modSession.Username, AddDepartment, _comodFiles.GarviDex) Then
                        .SiteInfo(Cloud.Session.modSession.Username).Departments.Add(AddDepartment)
                    End If
                End If

                If RemoveDepartment <> "" Then
                    If modAPIStaffListItem.IsInDepartment(mL2StaffList.Items(iIndex), Cloud.Session.modSession.Username, RemoveDepartment, _comodFiles.GarviDex) Then
                        .SiteInfo(Cloud.Session.modSession.Username).Departments.Remove(RemoveDepartment)
                    End If
                End If

                ' Each row is refreshed in place before anything is saved.
                UpdateStaffListItem(lvwStaff.SelectedItems(iCount), mL2StaffList.Items(iIndex))
            End With
        Next

        sID = Cloud.Session.modSession.Username
        ' Both lists are saved before the department fix-up below runs.
        _comodSerialise.WriteStaffAPI2_0(Me, sID, True, mLStaffList, mL2StaffList, True, True)

        iFixed = 0
        clBackup = Nothing
        ' Takes a snapshot of the list before the fix-up, either through APIClone or through a
        ' JSON serialise and deserialise round trip, as FASTER selects.
        If FASTER Then
            clBackup = APIClone(Of StaffList)(mL2StaffList)
        Else
            clBackup = JSONDeserialise(Of StaffList)(JSONSerialise(mL2StaffList, New String() {}))
        End If

        ' FixInvalidDepartments reports through iFixed how many corrections it made.
        modAPIStaffv2_0.FixInvalidDepartments(mL2StaffList, _comodMain.gbUsingSiteLevelDepartments, Cloud.Session.modSession.Username, iFixed)

        If iFixed > 0 Then
            ' A report is sent only when more than 10 fixes were made, and only if any departments
            ' exist. Every error while building or sending it is ignored.
            If iFixed > 10 Then
                ' report the problem
                Try
                    Dim sStack As String = ""
                    Try
                        ' The stack trace is optional and stays empty if it cannot be read.
                        sStack = Environment.StackTrace
                    Catch ex As Exception
                    End Try

                    If _comodFiles.Depts.Items.Count > 0 Then
                        clMessage = New EmailMessage(StringTable.StringTable.GetMessageText(6004), StringTable.StringTable.GetMessageText(12578), CStr(iFixed) & StringTable.StringTable.GetMessageText(16324) & Cloud.Session.modSession.Username, StringTable.StringTable.GetMessageText(16388) & Cloud.Session.modSession.Username & StringTable.StringTable.GetMessageText(16422) & sStack & StringTable.StringTable.GetMessageText(16456) & My.Application.Info.Version.ToString() & StringTable.StringTable.GetMessageText(16484), "", "", "", False)

                        ' The attachments are the pre-fix snapshot and the department list as
                        ' JSON. ASCII encoding replaces non-ASCII characters with question marks.
                        sStaffJSON = JSONSerialise(clBackup, New String() {})
                        sDeptsJSON = ""
                        If _comodFiles.Depts IsNot Nothing Then
                            sDeptsJSON = JSONSerialise(_comodFiles.Depts, New String() {})
                        End If

                        Using msStaff As New MemoryStream(Encoding.ASCII.GetBytes(sStaffJSON), False)
                            clMessage.Attachments.Add(New EmailMessage.Attachment(StringTable.StringTable.GetMessageText(16502), msStaff))
                            msStaff.Close()
                        End Using

                        Using msDepts As New MemoryStream(Encoding.ASCII.GetBytes(sDeptsJSON), False)
                            clMessage.Attachments.Add(New EmailMessage.Attachment(StringTable.StringTable.GetMessageText(16524), msDepts))
                            msDepts.Close()
                        End Using

                        modAPIEmailsv2_0.Send(_comodMain.BridaToAPIv2_0, Cloud.Session.modSession.Username, clMessage, "", 0L)
                    End If
                Catch ex As Exception
                End Try
            End If

            ' When any fix was made, mL2StaffList is replaced with a copy of the snapshot, so the
            ' in-memory list returns to its state from before the fix-up.
            If FASTER Then
                mL2StaffList = APIClone(Of StaffList)(clBackup)
            Else
                mL2StaffList = JSONDeserialise(Of StaffList)(JSONSerialise(clBackup, New String() {}))
            End If
        End If

        ' Full rebuild with no reselection, so the selection is cleared.
        UpdateStaffListView("", "")
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Close()
    End Sub

    '
    ' stub - the user has hit a key on the form
    '
    Private Sub frmStaffNonPayroll_API_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' F1 opens the human resources topic of the help file in the application folder.
        Select Case e.KeyCode
            Case Is = Keys.F1
                Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "\BridaTo2_0.chm", HelpNavigator.Topic, "HID_Human_Resources.htm")
                e.Handled = True    'stop the event from being raised again
        End Select
    End Sub

    Private Sub lvwStaff_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwStaff.SelectedIndexChanged
        ' Edit is enabled only when exactly one row is selected.
        btnEdit.Enabled = lvwStaff.SelectedItems.Count = 1
    End Sub

    ''' <summary>
    ''' Runs on every visibility change, not only the first show, so the staff lists are reloaded
    ''' each time. Nothing runs in the designer.
    ''' </summary>
    Private Sub frmStaffNonPayroll_API_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then Exit Sub

        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)

        If AppSettings.ControlHelpers.CaptureInProgress Then
            Using frmWait As New AppSettings.ControlHelpers.WaitingOverlay(Me)
                LoadStaff()
            End Using
        Else
            LoadStaff()
        End If
    End Sub

    ''' <summary>
    ''' If reading fails, the form is marked as shown and closed without building the list.
    ''' </summary>
    Private Sub LoadStaff()
        Dim sID As String

        sID = Cloud.Session.modSession.Username

        If _comodSerialise.ReadStaffAPI2_0(Me, sID, sID, mLStaffList, mL2StaffList, True) = False Then
            mbFormShown = True
            Close()
            Exit Sub
        End If

        ' The alternative rate column is dropped before any row is built, so the column count used
        ' for padding excludes it.
        lvwStaff.Columns.Remove(colAltRate)

        UpdateStaffListView("", "")

        ' Column titles and name indices are set after the first rebuild. That is harmless here
        ' because the rebuild passes no names to reselect.
        If _comodFiles.LocOpts.ShowSurnameLast Then
            miFirstNameCol = 0
            miSurnameCol = 1
            lvwStaff.Columns(0).Text = "First Name"
            lvwStaff.Columns(1).Text = "Surname"
        Else
            miSurnameCol = 0
            miFirstNameCol = 1
            lvwStaff.Columns(0).Text = "Surname"
            lvwStaff.Columns(1).Text = "First Name"
        End If

        mbFormShown = True

    End Sub

    ''' <summary>
    ''' Toggling the checkbox rebuilds the list, which also adds or removes the termination column.
    ''' </summary>
    Private Sub chkShowTerm_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowTerm.CheckedChanged
        UpdateStaffListView("", "")
    End Sub

    ''' <summary>
    ''' Orders rows by the text of one column using String.Compare, which is culture-aware and
    ''' case-sensitive. Numbers sort as text, so "10" comes before "9".
    ''' </summary>
    Public Class ListViewItemComparer
        Implements IComparer
        Private col As Integer
        Public Sub New(ByVal column As Integer)
            col = column
        End Sub
        ''' <summary>
        ''' If the cast or subitem lookup fails, for example because a row has fewer subitems, the
        ''' two rows are treated as equal rather than throwing.
        ''' </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Try
                Return String.Compare(CType(x, ListViewItem).SubItems(col).Text, CType(y, ListViewItem).SubItems(col).Text)
            Catch ex As Exception
                Return 0
            End Try
        End Function
    End Class
End Class
End Namespace
