' Handles the staff roster form's editing actions: opening the single-staff editor for the first
' selected row, sorting by a clicked column, opening the department roster dialog, and applying a
' pay group and department change to every selected row. Each edit path follows the same cycle. It
' resolves a store key and site username, reads or writes the shared ActiveStaff and AllStaff
' lists through _comodSerialise, changes them, then rebuilds the list view with PopulateStaffList.
' The department dialog gets this form as its IStaffSelector and calls ExtStaffSetSelected back
' while it is open. After the editor or the dialog closes, _comodLockForm re-enables the controls.
#Region " Imports "

Imports System.IO

Imports WelroDex
Imports WelroDex.Cloud.Session
Imports WelroDex.EmailUtilsv2_0
Imports WelroDex.StaffUtilsv2_0._StaffListItem
Imports WelroDex.StaffUtilsv2_0

Imports ObsaTo
Imports ObsaTo.Core

#End Region

Namespace StaffRoster
Partial Friend Class StaffListForm
    Inherits System.Windows.Forms.Form
    Implements frmStaffEdit_API.iParent, ExternalHosting.DepartmentRosterForm.IStaffSelector

    ''' <summary>
    ''' Edits only the first selected row. Its Tag must hold a numeric employee number, because CLng
    ''' converts it for the read. When no row is selected, nothing is read and only the controls are
    ''' re-enabled.
    ''' </summary>
    Private Sub OpenStaffEditor()
        If lvwStaff.SelectedItems.Count > 0 Then
            Dim lsEmpNo As String = CStr(lvwStaff.SelectedItems(0).Tag)

            ' Only a payroll bureau location picks the store from cboStore. Elsewhere the store
            ' stays Nothing, so the session username is used as both the site username and the
            ' store key.
            Dim lclsStore As StoreItem = If(_comodFiles.GarviDex.ThisLocationIsPayrollBureau, CType(cboStore.SelectedKey, StoreItem), Nothing)

            Dim lsUsername As String = If(lclsStore Is Nothing, modSession.Username, lclsStore.Username)
            Dim lsStoreKey As String = If(lclsStore Is Nothing, lsUsername, lclsStore.GetStoreKey())

            Dim lclsPayDetails As New PayDetails
            _comodSerialise.ReadPayDetailsAPI2_0(Me, lsStoreKey, Nothing, lclsPayDetails, True)

            Dim lclsEmpOrig As New StaffListItem
            Dim lclsEmp As New StaffListItem
            Dim lclsDetailOrig As New StaffDetailListItem
            Dim lclsDetail As New StaffDetailListItem

            Dim sStaffPassword As String = ""
            Dim sEmpPicture As String = ""

            ' The editor opens only if the staff record reads back. Both the original and working
            ' copies of the list item and detail item are filled, so the editor can compare them.
            If modAPIStaffv2_0.Read(Me, lsStoreKey, CLng(lsEmpNo), lclsEmpOrig, lclsEmp, _comodFiles.Access.AllowedPayrollOrHR(), lclsDetailOrig, lclsDetail, sStaffPassword, sEmpPicture, False) Then
                Dim bCancelled As Boolean

                'Create a modal dialogue form
                If AppSettings.ControlHelpers.CaptureInProgress Then
                    Using lclsOverlay As New AppSettings.ControlHelpers.WaitingOverlay(Me)
                        Dim lfrmEdit As New frmNewLookStaffEdit_API(lclsEmpOrig, lclsEmp, lclsDetailOrig, lclsDetail, AllStaff, sStaffPassword, sEmpPicture, True, Me, lsStoreKey, lsUsername, False, False, lclsPayDetails) With {.StartPosition = FormStartPosition.CenterParent}
                        lfrmEdit.ShowDialog(Me)
                        bCancelled = lfrmEdit.retCancelled
                        lfrmEdit.Dispose()
                    End Using
                Else
                    Dim lfrmEdit As New frmStaffEdit_API(lclsEmpOrig, lclsEmp, New StaffDetailListItem, New StaffDetailListItem, AllStaff, sStaffPassword, sEmpPicture, True, Me, lsStoreKey, lsUsername, False, False, lclsPayDetails)
                    lfrmEdit.ShowDialog(Me)
                    bCancelled = lfrmEdit.retCancelled
                    lfrmEdit.Dispose()
                End If

                ' After a save, the lists are reread from storage. The edited person's first name
                ' and surname are then looked up by employee number and passed to
                ' PopulateStaffList. If the lookup returns -1 or an out-of-range index, empty
                ' names are passed.
                If Not bCancelled Then
                    _comodSerialise.ReadStaffAPI2_0(Me, lsStoreKey, lsUsername, ActiveStaff, AllStaff, False)

                    Dim nStaffIndex As Integer = FindStaffIndex(AllStaff, lsEmpNo, True)

                    Dim sFirstName As String = ""
                    Dim sSurname As String = ""

                    If nStaffIndex > -1 AndAlso nStaffIndex < AllStaff.Items.Count Then
                        sFirstName = AllStaff.Items(nStaffIndex).FirstName
                        sSurname = AllStaff.Items(nStaffIndex).Surname
                    End If

                    PopulateStaffList(sFirstName, sSurname, cbOnboard.SelectedIndex > 0)
                End If

                ' Pay groups are reloaded whether the editor was saved or cancelled.
                LoadPayGroups("")
            End If
        End If

        _comodLockForm.ForceReEnableControls(Nothing)
    End Sub

#Region "Event Handlers - Limited to Current Display"

    ''' <summary>
    ''' The clicked column index is kept in _initStageOne. Assigning a new ListViewItemSorter makes
    ''' the ListView sort again at once.
    ''' </summary>
    Private Sub OnColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs)
        _initStageOne = e.Column
        lvwStaff.ListViewItemSorter = New ColumnSortRequest(e.Column)
    End Sub

    Public Sub HandleRefresh(ByVal sender As Object, ByVal e As System.EventArgs)
        ShowStaffEditor()
    End Sub

    ''' <summary>
    ''' The department dialog opens only if the staff lists for the selected store read back. The
    ''' DirectCast requires cboStore to hold a StoreItem. The dialog gets Me so it can call
    ''' ExtStaffSetSelected.
    ''' </summary>
    Private Sub HandleLoad(ByVal sender As Object, ByVal e As System.EventArgs)
        If _comodSerialise.ReadStaffAPI2_0(Me, DirectCast(cboStore.SelectedKey, StoreItem).GetStoreKey(), GetUsernameForStore(), ActiveStaff, AllStaff, False) Then
            Dim lfrmDepts As New ExternalHosting.DepartmentRosterForm(Me)
            lfrmDepts.ShowDialog(Me)
        End If

        _comodLockForm.ForceReEnableControls(Nothing)
    End Sub

#End Region


    ''' <summary>
    ''' An empty string for any argument leaves that part unchanged. Rows whose employee number is
    ''' not found in AllStaff are skipped.
    ''' </summary>
    Public Sub ExtStaffSetSelected(ByVal tAddDeptKey As String, ByVal tRemoveDeptKey As String, ByVal tPayGroup As String) Implements ExternalHosting.DepartmentRosterForm.IStaffSelector.ExtStaffSetSelected
        'Applies the given pay group and departments to every selected staff member

        Dim lsOrgStaffNo As String
        Dim nStaffIndex As Integer
        Dim slEmp As StaffListItem = Nothing

        For nIndex As Integer = 0 To lvwStaff.SelectedItems.Count - 1
            lsOrgStaffNo = CStr(lvwStaff.SelectedItems(nIndex).Tag)

            nStaffIndex = FindStaffIndex(AllStaff, lsOrgStaffNo, True)

            If nStaffIndex = -1 Then
                Continue For
            End If

            slEmp = AllStaff.Items(nStaffIndex)

            If tPayGroup <> "" Then
                slEmp.PayGroup = tPayGroup
            End If

            ' A department is added only if the staff member is not already in it for this site,
            ' which avoids duplicate keys. It is removed only if present.
            If tAddDeptKey <> "" Then
                If Not modAPIStaffListItem.IsInDepartment(AllStaff.Items(nStaffIndex), GetUsernameForStore(), tAddDeptKey, _comodFiles.GarviDex) Then
                    slEmp.SiteInfo(GetUsernameForStore()).Departments.Add(tAddDeptKey)
                End If
            End If

            If tRemoveDeptKey <> "" Then
                If modAPIStaffListItem.IsInDepartment(AllStaff.Items(nStaffIndex), GetUsernameForStore(), tRemoveDeptKey, _comodFiles.GarviDex) Then
                    slEmp.SiteInfo(GetUsernameForStore()).Departments.Remove(tRemoveDeptKey)
                End If
            End If

            Dim lvItem As ListViewItem = lvwStaff.SelectedItems(nIndex)
            ' Each changed row is redrawn from AllStaff at once, before the lists are written.
            PopulateStaffRow(lvItem, AllStaff.Items(nStaffIndex))

            slEmp = Nothing
        Next

        Dim slStoreKey As String = CType(cboStore.SelectedKey, StoreItem).GetStoreKey()
        Dim slSite As String = GetUsernameForStore()

        ' The lists are written before FixInvalidDepartments runs. The copy taken next therefore
        ' matches what was saved.
        _comodSerialise.WriteStaffAPI2_0(Me, slStoreKey, True, ActiveStaff, AllStaff, True, False)

        Dim nFixedCount As Integer = 0
        Dim lstcStaff As StaffList = Nothing

        ' Core.FASTER chooses APIClone. The other path makes a separate copy through a JSON
        ' serialise and deserialise round trip.
        If Core.FASTER Then
            lstcStaff = APIClone(Of StaffList)(AllStaff)
        Else
            lstcStaff = JSONDeserialise(Of StaffList)(JSONSerialise(AllStaff))
        End If

        modAPIStaffv2_0.FixInvalidDepartments(AllStaff, _comodMain.gbUsingSiteLevelDepartments, slSite, nFixedCount)

        ' Any repairs trigger a restore of AllStaff from the copy below. An email with both JSON
        ' files attached is sent only when more than 10 entries were repaired and departments
        ' exist. For example, 3 repairs restore without an email, while 12 send one. Any failure
        ' while building or sending it is swallowed.
        If nFixedCount > 0 Then
            If nFixedCount > 10 Then
                Try
                    Dim sStackTrace As String = ""

                    Try
                        sStackTrace = Environment.StackTrace
                    Catch exStack As Exception
                    End Try

                    If _comodFiles.Depts.Items.Count > 0 Then
                        Dim lclsEmail As New EmailMessage(StringTable.StringTable.GetMessageText(6004), StringTable.StringTable.GetMessageText(12578), nFixedCount & StringTable.StringTable.GetMessageText(16324) & modSession.Username, StringTable.StringTable.GetMessageText(16388) & modSession.Username & StringTable.StringTable.GetMessageText(16422) & sStackTrace & StringTable.StringTable.GetMessageText(16456) & My.Application.Info.Version.ToString() & StringTable.StringTable.GetMessageText(16484), "", "", "", False)

                        Dim sBackupJson As String = JSONSerialise(lstcStaff)
                        Dim sDeptsJson As String = ""

                        If _comodFiles.Depts IsNot Nothing Then
                            sDeptsJson = JSONSerialise(_comodFiles.Depts)
                        End If

                        ' The backup JSON is attached as UTF-8 so every character is kept.
                        Dim aBackupBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(sBackupJson)
                        ' The stream is read-only over the whole byte array, and its buffer is
                        ' left publicly visible.
                        Using msBackup As New MemoryStream(aBackupBytes, 0, aBackupBytes.Length, False, True)
                            lclsEmail.Attachments.Add(New EmailMessage.Attachment(StringTable.StringTable.GetMessageText(16502), msBackup))
                            msBackup.Close()
                        End Using

                        Dim aDeptsBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(sDeptsJson)
                        Using msDepts As New MemoryStream(aDeptsBytes, 0, aDeptsBytes.Length, False, True)
                            lclsEmail.Attachments.Add(New EmailMessage.Attachment(StringTable.StringTable.GetMessageText(16524), msDepts))
                            msDepts.Close()
                        End Using

                        modAPIEmailsv2_0.Send(_comodMain.BridaToAPIv2_0, modSession.Username, lclsEmail, "", 0L)
                    End If
                Catch ex As Exception
                End Try
            End If

            ' Any changes FixInvalidDepartments made to AllStaff in memory are replaced by the
            ' copy taken before it ran.
            If Core.FASTER Then
                AllStaff = APIClone(Of StaffList)(lstcStaff)
            Else
                AllStaff = JSONDeserialise(Of StaffList)(JSONSerialise(lstcStaff))
            End If
        End If

        'Staff can and will move between stores (sites), so only keep those in the current one
        If slSite <> slStoreKey AndAlso slSite <> "" AndAlso slStoreKey <> "" Then
            For lRow As Integer = ActiveStaff.Items.Count - 1 To 0 Step -1
                If Not ActiveStaff.Items(lRow).Sites.Contains(slSite) Then
                    ActiveStaff.Items.RemoveAt(lRow)
                End If
            Next

            For nEdit As Integer = AllStaff.Items.Count - 1 To 0 Step -1
                If Not AllStaff.Items(nEdit).Sites.Contains(slSite) Then
                    AllStaff.Items.RemoveAt(nEdit)
                End If
            Next
        End If

        ' The list is rebuilt with no names and keeps the current onboarding filter choice.
        PopulateStaffList("", "", cbOnboard.SelectedIndex > 0)
    End Sub

#Region "Private Functions"

    ''' <summary>
    ''' Returns GetStaffAge for a temporary entry that carries only the given date of birth,
    ''' measured against today, not a list index.
    ''' </summary>
    Private Function FindStaffByDob(ByVal tDOB As Date) As Integer
        Return GetStaffAge(New clStaff.Entry With {.DOB = tDOB}, Today)
    End Function

#End Region

#Region "Custom Class Events"

    Private Sub OnCloseClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

#End Region

End Class
End Namespace
