' Handles setup-form events that keep paired "names" and "counts" check boxes from being on
' together, show or hide option panels from check box and radio states, and limit grid editing to
' two email columns. Two public routines walk the site email grids row by row and save each row
' through clEmailApprovalPeople.DoAddUpdate, stamping the current time and user. Several handlers
' set Checked on other boxes, which raises those boxes' own CheckedChanged handlers, so changes to
' the name and count boxes cascade. The visibility handlers keep no state and read the controls
' fresh on each call; only UpdateLeaveInfoVisibility also checks _isLoaded.
Namespace WelroDex
Partial Public Class frmPortalSetup
    Inherits System.Windows.Forms.Form

    Private Sub InitializeOtherOptions(ByVal sender As Object, ByVal e As EventArgs) Handles chkEXPShowNames.CheckedChanged
        Dim showNames As Boolean = False
        Dim showCounts As Boolean = False
        ' CallByName reads, by late binding, a property named by a string-table entry on the
        ' sender and converts it to Boolean. Because Or and And do not short-circuit, that read
        ' runs whichever control raised the event.
        If (sender Is chkShowOtherCounts Or sender Is chkEXPSupressnames) And CallByName(sender, Global.StringTable.StringTable.GetMessageText(32648), CallType.Get) Then
            showCounts = True
            showNames = False
        End If
        If (sender Is chkShowOtherNames Or sender Is chkEXPShowNames) And CallByName(sender, Global.StringTable.StringTable.GetMessageText(32648), CallType.Get) Then
            showCounts = False
            showNames = True
        End If
        ' Only chkEXPShowNames is wired here. If it becomes checked, showNames is True and
        ' showCounts False, so both names boxes end checked and both counts boxes cleared. If it
        ' becomes unchecked, all four end cleared. Assigning an unchanged Checked value raises no
        ' event, while any real change fires that box's own handler.
        chkEXPShowNames.Checked = showNames
        chkShowOtherNames.Checked = showNames
        chkEXPSupressnames.Checked = showCounts
        chkShowOtherCounts.Checked = showCounts
    End Sub

    Private Sub ClearNamesWhenCountsChecked(ByVal sender As Object, ByVal e As EventArgs)
        If chkEXPSupressnames.Checked Then chkEXPShowNames.Checked = False
    End Sub

    ''' <summary>
    ''' Lets them see individual department's counts in their Roster without the actual individual names
    ''' </summary>
    Private Sub chkShowOtherCounts_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowOtherCounts.CheckedChanged
        ' This handler and ClearOtherNamesSelection clear each other's box, so at most one of the
        ' pair stays checked. The cleared box's handler then does nothing because its box is
        ' already unchecked.
        If chkShowOtherCounts.Checked Then chkShowOtherNames.Checked = False
    End Sub

    Private Sub rdYesStaffNotes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdYesStaffNotes.CheckedChanged
        SetControlVisible(GetStaffNotesPanel(Me), rdYesStaffNotes.Checked)
    End Sub

    Private Sub SyncEmailAdminPanelVisibility(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Email_Admin_For_Requests_Div.Visible = IsCheckBoxChecked(GetChkEmailAdminLeave(Me))
    End Sub

    Private Sub SyncCountsPanelVisibility(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SetControlVisible(GetCountsPanel(Me), IsCheckBoxChecked(GetChkMultipleAuth(Me)))
    End Sub

    Private Sub UpdateLeaveInfoVisibility(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LeaveInfo_Div.Visible = rd_Yes_Allowleave.Checked
        ' HideShowTabEmailDetails runs only while _isLoaded is False. Once it is True, just the
        ' panel visibility is updated.
        If _isLoaded Then Exit Sub
        HideShowTabEmailDetails()
    End Sub

    Private Sub ToggleRosterVisibility(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Roster_Div.Visible = IsRadioChecked(GetYesRosterRadio(Me))
    End Sub

    Private Sub ClearOtherNamesSelection(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowOtherNames.CheckedChanged
        If chkShowOtherNames.Checked Then chkShowOtherCounts.Checked = False
    End Sub

    Private Sub SyncStaffNotesEmailVisibility(ByVal sender As System.Object, ByVal e As System.EventArgs)
        staffnotesdiv_emails.Visible = IsCheckBoxChecked(GetChkEmailStaffNotes(Me))
    End Sub

    Private Sub SyncStaffNotesAddressVisibility(ByVal sender As System.Object, ByVal e As System.EventArgs)
        staffnotesdiv_emailaddress.Visible = IsCheckBoxChecked(GetChkMultipleAuthDailyStf(Me))
    End Sub

    Private Sub CancelProtectedColumnEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs)
        ' Both column indexes are looked up by name on every call, so renaming either grid column
        ' changes which columns stay editable.
        Dim firstcol As Integer = DirectCast(sender, C1.Win.C1FlexGrid.C1FlexGrid).Cols(Global.StringTable.StringTable.GetMessageText(737882)).Index
        Dim secondcol As Integer = DirectCast(sender, C1.Win.C1FlexGrid.C1FlexGrid).Cols(Global.StringTable.StringTable.GetMessageText(737956)).Index
        If e.Col = firstcol Then Exit Sub
        If e.Col = secondcol Then Exit Sub
        ' An edit in any column other than the two named email columns is cancelled.
        e.Cancel = True
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.ShowSiteInfoConfirmation()
    End Sub

    Private Sub SaveInfoClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butSaveInfo.Click
        Me.SaveInfo()
    End Sub

#Region "Site Edit Emails People"

    Public Sub UpdateSiteEditEmailAuthPeople()

        Dim emaillst As New clEmailApprovalPeople
        Dim siteemailsdg As C1.Win.C1FlexGrid.C1FlexGrid = CType(GetGrdEmailDetails(Me), C1.Win.C1FlexGrid.C1FlexGrid)
        Dim sitecode As Integer = siteemailsdg.Cols(Global.StringTable.StringTable.GetMessageText(46634)).Index
        Dim deptcol As Integer = siteemailsdg.Cols("Department").Index
        Dim emailcol As Integer = siteemailsdg.Cols(Global.StringTable.StringTable.GetMessageText(737882)).Index
        Dim secondemailcol As Integer = siteemailsdg.Cols(Global.StringTable.StringTable.GetMessageText(737956)).Index
        ' The loop starts at 1 because row 0 of the grid is its header row.
        For row As Integer = 1 To siteemailsdg.Rows.Count - 1
            emaillst = New clEmailApprovalPeople

            emaillst.ApprovalEmailAddr = siteemailsdg(row, emailcol).ToString
            emaillst.ApprovalName = ""
            emaillst.SiteCode = siteemailsdg(row, sitecode).ToString
            emaillst.EmailType = Global.StringTable.StringTable.GetMessageText(509984)
            emaillst.Department = siteemailsdg(row, deptcol).ToString
            emaillst.WhenChanged = Now.ToString(Global.StringTable.StringTable.GetMessageText(738554))
            emaillst.WhoChanged = CStr(GetCurrentUserName(_comodFiles.Access))
            ' Each row is saved twice through the same object. The second save changes only
            ' EmailType and the address, which comes from the second email column, and keeps the
            ' site, department and audit fields set for the first save.
            emaillst.DoAddUpdate()

            emaillst.EmailType = Global.StringTable.StringTable.GetMessageText(78944)
            emaillst.ApprovalEmailAddr = siteemailsdg(row, secondemailcol).ToString
            emaillst.DoAddUpdate()
        Next
        ' Only the local reference is cleared; the grid on the form is untouched.
        siteemailsdg = Nothing

    End Sub


#End Region
#Region "Site Edit EmailStaffNotes People"

    Public Sub UpdateSiteEditEmailStaffNotesPeople()

        Dim emaillst As New clEmailApprovalPeople
        Dim siteemailsdg As C1.Win.C1FlexGrid.C1FlexGrid = CType(GetStaffNotesEmailsGrid(Me), C1.Win.C1FlexGrid.C1FlexGrid)
        Dim sitecode As Integer = siteemailsdg.Cols(Global.StringTable.StringTable.GetMessageText(46634)).Index
        Dim emailtype As String = "staff_notes"
        Dim deptcol As Integer = siteemailsdg.Cols("Department").Index
        Dim emailcol As Integer = siteemailsdg.Cols("Emailadd").Index
        ' One emaillst instance is reused for every row, so each field the loop does not reassign
        ' carries over from the previous row.
        For row As Integer = 1 To siteemailsdg.Rows.Count - 1
            emaillst.EmailType = emailtype
            emaillst.Department = siteemailsdg(row, deptcol).ToString
            emaillst.ApprovalEmailAddr = siteemailsdg(row, emailcol).ToString
            emaillst.ApprovalName = ""
            emaillst.SiteCode = siteemailsdg(row, sitecode).ToString
            ' The fixed pattern gives a 12-hour clock with AM/PM; for example 14:05:09 is written
            ' as 02:05:09 PM.
            emaillst.WhenChanged = Now.ToString("MM/dd/yyyy hh:mm:ss tt")
            ' If the user lookup throws, the error is swallowed and WhoChanged keeps the previous
            ' row's value, or its initial value on the first row.
            Try
                emaillst.WhoChanged = CStr(GetCurrentUserName(_comodFiles.Access))
            Catch ex As Exception
            End Try
            emaillst.DoAddUpdate()
        Next
        siteemailsdg = Nothing

    End Sub

#End Region

End Class


End Namespace
