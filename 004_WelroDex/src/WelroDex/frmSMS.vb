' Shows every non-terminated current staff member with their mobile number in an editable grid,
' sorted by name, and saves the numbers back before closing or opening any send form. Each row's
' Tag holds its staff entry, and ValidateNumbers uses it to write the cell value back to that
' entry. CellFormatting only changes how numbers are displayed, not the cell values that get
' saved. The mblnLoaded flag stops the proxy checkbox from writing options while the form is still
' being set up.
Namespace WelroDex
Public Class frmSMS

  Private mblnLoaded As Boolean

  Private Sub frmSMS_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown

    With dgvNumbers
      .AlternatingRowsDefaultCellStyle.BackColor = Color.FromArgb(_comodFiles.Colours.Standard.AlternateRowBackColour)
    End With

    Dim mintStaffNdx As Integer
    Dim mintRow As Integer

    For mintStaffNdx = 0 To App.RosterHelpers.CurrentStaff.Count - 1
      If App.RosterHelpers.CurrentStaff(mintStaffNdx).IsTerminated Then Continue For
      mintRow = dgvNumbers.Rows.Add
      dgvNumbers.Rows(mintRow).Cells(0).Value = App.RosterHelpers.CurrentStaff(mintStaffNdx).FullName(Not _comodFiles.LocOpts.ShowSurnameLast, True, False, False)
      dgvNumbers.Rows(mintRow).Cells(0).Style.BackColor = SystemColors.ButtonFace
      dgvNumbers.Rows(mintRow).Cells(1).Value = RosterRules2.StaffRosterHelpers.GetMobileNo(App.RosterHelpers.CurrentStaff(mintStaffNdx))
      dgvNumbers.Rows(mintRow).Tag = App.RosterHelpers.CurrentStaff(mintStaffNdx)

      ' A centrally overridden mobile number cannot be edited in the grid, but ValidateNumbers
      ' still writes its value back.
      If App.RosterHelpers.CurrentStaff(mintStaffNdx).CentralOverrideMobileSet Then
        With dgvNumbers
          .Rows(mintRow).Cells(1).ReadOnly = True
        End With
      End If
    Next

    ' Sorting after all rows are added is safe because each Tag moves with its row.
    dgvNumbers.Sort(dgvNumbers.Columns(0), System.ComponentModel.ListSortDirection.Ascending)

    chkUseProxy.Checked = _comodFiles.LocOpts.Roster.UseSMSProxy

    btnCheckReplies.Visible = _comodFiles.GarviDex.SMS.ReplyOption = modEnums.enmSMSReplyOption.POLL

    btnHistory.Visible = Not (_comodFiles.GarviDex.SMS.APIKey = "")

    ' Set only after chkUseProxy is initialised, so the CheckedChanged raised by that assignment
    ' exits early.
    mblnLoaded = True

    Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)

  End Sub

  Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
    ' Cancel still saves any numbers edited in the grid.
    Call ValidateNumbers()
    Me.Close()
  End Sub

  Private Sub btnSendRoster_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendRoster.Click
    Call ValidateNumbers()
    ' The two send buttons differ only in the first constructor argument.
    Call New frmSMSSend(False, #1/1/1900#).ShowDialog(Me)
  End Sub

  Private Sub btnSendMessage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendMessage.Click
    Call ValidateNumbers()
    Call New frmSMSSend(True, #1/1/1900#).ShowDialog(Me)
  End Sub

  Private Sub dgvNumbers_CellFormatting(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs) Handles dgvNumbers.CellFormatting
    If e.ColumnIndex <> 1 Then Exit Sub

    Dim mstrNumber As String
    Try
      If TypeOf (e.Value) Is String Then
        With e
          mstrNumber = CType(.Value, String)
          ' Removes the PlusSign, FullStop, Space and Dash resource strings; for example "0000"
          ' then converts to 0 and shows blank, and text that CSng cannot parse throws and is
          ' blanked by the Catch.
          mstrNumber = mstrNumber.Replace(My.Resources.PlusSign, "").Replace(My.Resources.FullStop, "").Replace(My.Resources.Space, "").Replace(My.Resources.Dash, "").Trim
          If mstrNumber = "" Then
            .Value = ""
          ElseIf CSng(mstrNumber) <> 0 Then
            .Value = mstrNumber
          Else
            .Value = ""
          End If
        End With
      Else
        If e.Value = 0 Then e.Value = ""
      End If
    Catch ex As Exception
      e.Value = ""
    End Try
  End Sub

#Region "Helper Functions"
  ''' <summary>
  ''' Only the PlusSign string is removed here, so other separators stay in the saved number; an
  ''' empty cell (Nothing) is saved as "".
  ''' </summary>
  Private Sub ValidateNumbers()
    Dim mintRow As Integer
    Dim mstrNumber As String

    For mintRow = 0 To dgvNumbers.Rows.Count - 1
      mstrNumber = CStr(dgvNumbers.Rows(mintRow).Cells(1).Value)
      If mstrNumber IsNot Nothing Then
        mstrNumber = mstrNumber.Replace(My.Resources.PlusSign, "")
      End If
      If mstrNumber IsNot Nothing Then
        RosterRules2.StaffRosterHelpers.SetMobileNo(CType(dgvNumbers.Rows(mintRow).Tag, clStaff.Entry), mstrNumber)
      Else
        RosterRules2.StaffRosterHelpers.SetMobileNo(CType(dgvNumbers.Rows(mintRow).Tag, clStaff.Entry), "")
      End If
    Next
  End Sub
#End Region

  Private Sub btnCheckReplies_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheckReplies.Click
    Dim mfrmSMSReplies As New frmSMSReplies
    mfrmSMSReplies.ShowDialog(Me)
  End Sub

  Private Sub chkUseProxy_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseProxy.CheckedChanged
    If Not mblnLoaded Then Exit Sub
    ' Local options are read again before the proxy flag is changed, so the write saves the stored
    ' values with only that flag updated.
    _comodSerialise.ReadLocOpts(Me, "", "")
    _comodFiles.LocOpts.Roster.UseSMSProxy = chkUseProxy.Checked
    _comodSerialise.WriteLocOpts(Me)
  End Sub

  Private Sub btnHistory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHistory.Click
    Call New frmSMSEnquiry().ShowDialog(Me)
  End Sub


End Class
End Namespace
