' Handles three parts of the staff edit form: weekly shift templates, the qualifications grid and
' the mobile clock-in controls. The mStandardShifts list and the cbTemplateName combo are kept in
' step, with one "Week n" item built from each list entry's Week value. Removing a week deletes
' its list entry, renumbers the entries after it and rebuilds the combo. Qualification rows come
' back from a chooser dialog, are checked against _comodFiles.Qualification and are then
' recoloured.
Imports WelroDex.MessageBox
Imports MessageDialogs

Namespace WelroDex
Partial Public Class frmStaffEdit_API
    Inherits System.Windows.Forms.Form

    Private Sub ResetStandardShifts(sender As System.Object, e As System.EventArgs)

        Dim iMoveWeek As Integer

        ' Week 1 is never removed; it is only reset in place, so the list keeps at least that
        ' entry.
        If Not (cbTemplateName.SelectedItem = "Week 1") Then

            ' The week number is read from position IndexOf("Monday")+5 to the end. For "Week 3"
            ' without "Monday", IndexOf gives -1, so the read starts at index 4, giving " 3",
            ' which converts to 3.
            iMoveWeek = FindShiftIndexForWeek(CType(cbTemplateName.Text.Substring(cbTemplateName.Text.IndexOf("Monday") + 5, cbTemplateName.Text.Length - (cbTemplateName.Text.IndexOf("Monday") + 5)), Integer))

            If modMessageBox.Show(Me, "Do you want to overwrite the existing stored roster templates for " & cbTemplateName.SelectedItem & "?" & ControlChars.Cr & ControlChars.Cr &
            "This will delete existing rosters from your database.", "Confirm", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then

                ' A result of -1 means no entry was found, so nothing is removed, but the combo is
                ' still rebuilt.
                If iMoveWeek <> -1 Then
                    mStandardShifts.RemoveAt(iMoveWeek)

                    ' Renumbering keeps the remaining weeks numbered 1 to n with no gap before the
                    ' combo is rebuilt from them.
                    Call RenumberShiftsFrom(iMoveWeek)
                End If

                cbTemplateName.Items.Clear()

                For i As Integer = 0 To mStandardShifts.Count - 1
                    cbTemplateName.Items.Add("Week " & mStandardShifts(i).Week)
                Next

                ' When the last week was removed, the index is now past the end, so the previous
                ' item is selected. For example, with three weeks and index 2 removed, the count
                ' becomes 2 and index 1 is selected.
                cbTemplateName.SelectedIndex = If(iMoveWeek > cbTemplateName.Items.Count - 1, iMoveWeek - 1, iMoveWeek)

            End If

        Else

            If modMessageBox.Show(Me, "Do you want to reset the shifts for " & cbTemplateName.SelectedItem & "?", "Confirm", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then

                ' A new empty template replaces the old one, and Week is set back to 1 so the
                ' combo text still matches.
                mStandardShifts(0) = New ObsaTo.Core.ShiftTemplate
                mStandardShifts(0).Week = 1

                Call BuildRoster()

            End If

        End If

    End Sub

    Private Sub RenumberShiftsFrom(ByVal iDestWeek As Integer)

        ' Each entry's Week is set to its position plus one. Removing index 1 from weeks 1, 2, 3
        ' moves old week 3 to index 1, and it becomes week 2.
        For i As Integer = iDestWeek To mStandardShifts.Count - 1
            mStandardShifts(i).Week = i + 1
        Next

    End Sub

    Private Sub EditShiftTemplate(sender As System.Object, e As System.EventArgs)
        ' The chooser opens only when more than one week is listed.
        If cbTemplateName.Items.Count > 1 Then
            If New frmEmployeeOrWeekChooser(True, mFullStaffList, mStaffMemberToChange.Code, CType(cbTemplateName.Text.Substring(cbTemplateName.Text.IndexOf("Monday") + 5, cbTemplateName.Text.Length - (cbTemplateName.Text.IndexOf("Monday") + 5)), Integer), mStandardShifts, Me).ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

                Call PopulateRosterStrips()

            End If
        End If
    End Sub

    Private Sub AddShiftTemplate(sender As System.Object, e As System.EventArgs) Handles btnCopyFromEmployee.Click
        If New frmEmployeeOrWeekChooser(False, mFullStaffList, mStaffMemberToChange.Code, CType(cbTemplateName.Text.Substring(cbTemplateName.Text.IndexOf("Monday") + 5, cbTemplateName.Text.Length - (cbTemplateName.Text.IndexOf("Monday") + 5)), Integer), mStandardShifts, Me).ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

            Call PopulateRosterStrips()

        End If

    End Sub

    Private Sub ConfirmRemoveQualification(sender As System.Object, e As System.EventArgs)

        Dim iRow As Integer = grdQualifications.Row

        ' Column 1 of the current row supplies the text shown in the prompt.
        If MessageBoxCompat.ShowMessage(Me, "Do you want to remove the qualification " & grdQualifications(iRow, 1) & "?", MsgBoxStyle.YesNo, Nothing) = Windows.Forms.DialogResult.Yes Then
            grdQualifications.RemoveItem(iRow)
        End If

    End Sub

    Private Sub RefreshQualificationsGrid(sender As System.Object, e As System.EventArgs)

        Dim lstExistingCodes As New List(Of String)

        ' Rows are read from 1, so row 0 is skipped, and column 0 supplies the codes already
        ' present. These are passed to the dialog.
        For i As Integer = 1 To grdQualifications.Rows.Count - 1
            lstExistingCodes.Add(CStr(grdQualifications(i, 0)))
        Next

        Dim frm As New frmAddQualifications(lstExistingCodes)

        If frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

            For i As Integer = 0 To frm.QualificationCodes.Count - 1

                Dim iIndex As Integer = _comodFiles.Qualification.IndexOf(frm.QualificationCodes(i))

                ' Codes not found in _comodFiles.Qualification are skipped. New rows get the code,
                ' the name and two null cells.
                If iIndex <> -1 Then
                    grdQualifications.AddItem(New Object() {_comodFiles.Qualification(iIndex).InternalCode, _comodFiles.Qualification(iIndex).Name, DBNull.Value, DBNull.Value})
                End If

            Next

            ' Every row is recoloured, not just the added ones, by passing its code and style
            ' colours to GetQualificationColours.
            For i As Integer = 1 To grdQualifications.Rows.Count - 1
                _comodFiles.Colours.GetQualificationColours(grdQualifications.Rows(i)("Code").ToString(), grdQualifications.Rows(i).StyleNew.ForeColor, grdQualifications.Rows(i).StyleNew.BackColor)
            Next

        End If

    End Sub

    Private Sub ValidateTemplateName(sender As System.Object, e As System.EventArgs)

        If cbTemplateName.Text <> "" Then
            Call BuildRoster()
        End If

    End Sub

    Protected Overridable Sub SetMobileAccess(ByVal SportalRec As cls_v2_SiteStaffLink)

        Dim bPortalAccess As Boolean = chkMobile(False)

        Dim bSiteEnabled As Boolean = modSportal.SportalSiteRec.SiteEnabled = "T"

        Dim bNewMobileApp As Boolean = (modSportal.SportalSiteRec.SiteEnabled = "T") And (SportalRec.MobileClockinWithApp = "T")

        _lblRequirePortal.Visible = modSportal.SportalSiteRec.SiteEnabled <> "T"

        ' With the site enabled and no portal access, the app option is forced on. As a result,
        ' the final Else branch is reached only when the site is disabled and there is no portal
        ' access.
        If Not bPortalAccess AndAlso Not bNewMobileApp AndAlso bSiteEnabled Then
            bNewMobileApp = True
        End If

        If bNewMobileApp Then

            chkMobile.Visible = False
            chkNewMobileApp.Location = chkMobile.Location
            chkNewMobileApp.Visible = True
            txtMobileClient.Text = "Use the mobile app to clock in."

        ElseIf bPortalAccess Then

            chkMobile.Visible = True
            chkNewMobileApp.Visible = False

            If Not bSiteEnabled Then

                _lblRequirePortal.Visible = True

                ' When the site is disabled, the portal option stays visible, but its text boxes
                ' and buttons are disabled.
                For Each ctl As Object In chkMobile.Controls
                    If TypeOf ctl Is TextBox Or TypeOf ctl Is Button Then
                        ctl.Enabled = False
                    End If
                Next

            End If

        Else

            chkMobile.Visible = False
            chkNewMobileApp.Location = chkMobile.Location
            chkNewMobileApp.Visible = True
            txtMobileClient.Text = "Use the mobile app to clock in."

        End If

    End Sub

End Class

End Namespace
