' Lists every staff member who is not terminated, with their mobile number, in an editable grid.
' It saves edited numbers back to the staff record and opens dialogs for sending, replies and
' history. On Shown, ReadStaff fills mStaffList and mcopySI, and each grid row keeps its staff
' code in its Tag. The send and cancel buttons first copy grid numbers into mcopySI and write both
' lists through UpdateStaffMobiles. The mbLoaded flag keeps the proxy checkbox from saving options
' while the form is being filled.
Imports WelroDex.StaffUtilsv2_0._StaffListItem
Imports WelroDex.StaffUtilsv2_0
Imports ObsaTo.Core.enmSMSType
Imports ObsaTo.Core.enmSMSStatus
Imports ObsaTo.Core

Namespace WelroDex
Public Class frmSMS_API
    ''' <summary>
    ''' Set to True only at the end of the Shown handler, so assigning chkUseProxy.Checked during
    ''' loading does not write options.
    ''' </summary>
    Private mbLoaded As Boolean = False
    ''' <summary>
    ''' mcopySI is the list the grid edits, and both lists are passed to WriteStaffAPI2_0 together.
    ''' </summary>
    Private mStaffList, mcopySI As ObsaTo.Core.StaffList

    Private Sub frmSMS_API_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        dgvNumbers.AlternatingRowsDefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(Colours.Standard.AlternateRowBackColour)
        ' If reading staff fails, the form closes before the grid is filled.
        If ReadStaff(Me, gbUsingSiteLevelDepartments, False, GarviDex.Sites(0).SiteName, Nothing, mStaffList, mcopySI, False, False, False, True, True, False, True, Nothing, False) = False Then
            Me.Close()
            Exit Sub
        End If
        For ctr As Integer = 0 To mcopySI.Items.Count - 1
            ' Terminated staff get no row, so UpdateStaffMobiles never changes their numbers.
            If IsTerminated(mcopySI.Items(ctr)) Then Continue For
            Dim iRow As Integer = dgvNumbers.Rows.Add
            dgvNumbers.Rows(iRow).Cells(0).Value = modAPIStaffListItem.FullName(Cloud.Session.Username, mcopySI.Items(ctr), Not LocOpts.ShowSurnameLast, True, UsingXero(False), IsPayroll(), False, False, False, False)
            dgvNumbers.Rows(iRow).Cells(0).Style.BackColor = System.Drawing.SystemColors.ButtonFace
            dgvNumbers.Rows(iRow).Cells(1).Value = mcopySI.Items(ctr).MobileNo
            ' The staff code in Tag lets UpdateStaffMobiles find the matching item after the grid
            ' is sorted.
            dgvNumbers.Rows(iRow).Tag = mcopySI.Items(ctr).Code
            ' Mobile numbers set centrally cannot be edited here.
            If mcopySI.Items(ctr).CentralOverrides.Mobile Then
                dgvNumbers.Rows(iRow).Cells(1).ReadOnly = True
            End If
        Next
        dgvNumbers.Sort(dgvNumbers.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
        chkUseProxy.Checked = LocOpts.Roster.UseSMSProxy
        ' Replies are only checked by hand when the reply option is POLL.
        btnCheckReplies.Visible = GarviDex.SMS.ReplyOption = modEnums.enmSMSReplyOption.POLL
        mbLoaded = True
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Cancel still saves any edited numbers.
        UpdateStaffMobiles()
        Me.Close()
    End Sub

    Private Sub btnSendRoster_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendRoster.Click
        UpdateStaffMobiles()
        ' Numbers are saved before the key check, so edits are kept even when sending is refused.
        If GarviDex.SMS.APIKey = "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Please add the API key first.", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If
        Dim F As New frmSMSSend(False, #1/1/1900#)
        F.ShowDialog(Me)
    End Sub

    Private Sub btnSendMessage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendMessage.Click
        UpdateStaffMobiles()
        If GarviDex.SMS.APIKey = "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Please add the API key first.", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If
        Dim F As New frmSMSSend(False, #1/1/1900#)
        F.ShowDialog(Me)
    End Sub

    Private Sub dgvNumbers_CellFormatting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles dgvNumbers.CellFormatting
        ' Only the mobile column is formatted, and this changes the displayed value, not the
        ' stored one.
        If e.ColumnIndex <> 1 Then Exit Sub
        Try
            Dim sV As String
            If TypeOf e.Value Is String Then
                sV = CStr(e.Value)
                ' For example, "+61-412:345" displays as "61412345". "000" displays blank because
                ' CSng gives 0, and text that CSng cannot parse throws and is blanked in the
                ' Catch.
                sV = sV.Replace("+", "").Replace("-", "").Replace(":", "").Trim
                If sV = "" Then
                    e.Value = ""
                    Exit Sub
                End If
                If CSng(sV) = 0 Then
                    e.Value = ""
                    Exit Sub
                End If
                e.Value = sV
            Else
                If e.Value = 0 Then
                    e.Value = ""
                End If
            End If
        Catch ex As Exception
            e.Value = ""
        End Try
    End Sub

    Private Sub UpdateStaffMobiles()
        Dim N As Integer = dgvNumbers.Rows.Count - 1
        For ctr As Integer = 0 To N
            ' Only "+" is removed before saving, so dashes and colons hidden by the formatting are
            ' still stored.
            Dim s As String = dgvNumbers.Rows(ctr).Cells(1).Value
            If Not s Is Nothing Then
                s = s.Replace("+", "")
            End If
            Dim iStaffRow As Integer = IndexOf(mcopySI, dgvNumbers.Rows(ctr).Tag, False)
            ' A row whose code is not found in mcopySI is skipped.
            If iStaffRow = -1 Then Continue For
            ' An empty cell is saved as an empty string.
            If s Is Nothing Then
                mcopySI.Items(iStaffRow).MobileNo = ""
            Else
                mcopySI.Items(iStaffRow).MobileNo = s
            End If
        Next
        WriteStaffAPI2_0(Me, GarviDex.Sites(0).SiteName, True, mStaffList, mcopySI, True, False)
    End Sub

    Private Sub btnCheckReplies_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheckReplies.Click
        If GarviDex.SMS.APIKey = "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Please add the API key first.", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If
        Dim F As New frmSMSReplies
        F.ShowDialog(Me)
    End Sub

    Private Sub chkUseProxy_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseProxy.CheckedChanged
        If Not mbLoaded Then Exit Sub
        ' Options are reloaded before this one setting is changed, so the other values written
        ' back are current.
        ReadLocOpts(Me, "", "")
        LocOpts.Roster.UseSMSProxy = Me.chkUseProxy.Checked
        WriteLocOpts(Me)
    End Sub

    Private Sub btnHistory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHistory.Click
        Dim F As New frmSMSEnquiry()
        F.ShowDialog(Me)
    End Sub
End Class
End Namespace
