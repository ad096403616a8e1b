' Lists each non-terminated current staff member with an editable email address and writes the
' edits back to their staff entries. The Shown handler fills the grid and stores each row's staff
' entry in its Tag. SaveEmailAddresses reads the rows back through those tags. Both buttons save
' first and go on only when every address is accepted. When the caption is "Staff Email
' Addresses", the send button is hidden and the cancel button acts as OK.
Namespace WelroDex
Public Class frmEmailRosters
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        If Me.btnSendRoster.Text = "OK" Then
            If Me.SaveEmailAddresses Then
                Me.SaveEmailAddresses()
                Me.Close()
            End If
            Exit Sub
        End If
        ' A failed save keeps the form open, so the user must fix or clear each rejected address
        ' before leaving.
        If Me.SaveEmailAddresses Then
            Me.Close()
        End If
    End Sub

    Private Sub btnSendRoster_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendRoster.Click
        If Me.SaveEmailAddresses Then
            Using frm As New frmEmailRoster
                frm.ShowDialog(Me)
            End Using
        End If
    End Sub


    Private Sub btnSendRoster_Click_(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Me.SaveEmailAddresses Then
            Dim frm As New frmEmailRoster
            frm.ShowDialog(Me)
        End If
    End Sub

    ''' <summary>
    ''' Valid and empty rows are written even when other rows fail, and the result is True only if
    ''' no row was rejected. For example, with two rows where the second fails CheckEmailAddress,
    ''' the first is saved, the message lists "name - address" for the second, and False is
    ''' returned.
    ''' </summary>
    Private Function SaveEmailAddresses() As Boolean
        Dim bOK As Boolean = True
        Dim sErr As String = ""
        Dim c As Integer = dgvEmails.Rows.Count - 1

        For i As Integer = 0 To c
            Dim sEmail As String = CStr(dgvEmails.Rows(i).Cells(1).Value)
            If String.IsNullOrEmpty(sEmail) Then
                ' An empty cell clears the stored email instead of counting as an error.
                RosterRules2.StaffRosterHelpers.SetStaffEmail(CType(dgvEmails.Rows(i).Tag, clStaff.Entry), "")
            ElseIf _comodMain.CheckEmailAddress(sEmail, False) Then
                RosterRules2.StaffRosterHelpers.SetStaffEmail(CType(dgvEmails.Rows(i).Tag, clStaff.Entry), sEmail)
            Else
                sErr += dgvEmails.Rows(i).Cells(0).Value & " - " & sEmail & vbCrLf
                bOK = False
            End If
        Next

        ' Report the addresses that were not valid.
        If sErr <> "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "There were errors with email addresses in below:" & vbCrLf & vbCrLf & sErr, MsgBoxStyle.OkOnly, Nothing)
        End If
        Return bOK
    End Function

    Private Sub frmEmailRosters_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        Dim x As Integer, i As Integer
        If Me.Text = "Staff Email Addresses" Then
            btnSendRoster.Visible = False
            btnCancel.Text = "OK"
        End If
        dgvEmails.AlternatingRowsDefaultCellStyle.BackColor = Color.FromArgb(_comodFiles.Colours.Standard.AlternateRowBackColour)
        For x = 0 To App.RosterHelpers.CurrentStaff.Count - 1
            ' Terminated staff get no row, so saving never changes their addresses.
            If Not App.RosterHelpers.CurrentStaff(x).IsTerminated Then
                i = dgvEmails.Rows.Add
                dgvEmails.Rows(i).Cells(0).Value = App.RosterHelpers.CurrentStaff(x).FullName(Not _comodFiles.LocOpts.ShowSurnameLast, True, False, False)
                dgvEmails.Rows(i).Cells(0).Style.BackColor = SystemColors.ButtonFace
                dgvEmails.Rows(i).Cells(1).Value = RosterRules2.StaffRosterHelpers.GetEntryEmail(App.RosterHelpers.CurrentStaff(x))
                If App.RosterHelpers.CurrentStaff(x).CentralOverrideEmailSet Then
                    ' The locked value is still written back on save, because the save loop visits
                    ' every row.
                    dgvEmails.Rows(i).Cells(1).ReadOnly = True
                End If
                dgvEmails.Rows(i).Tag = App.RosterHelpers.CurrentStaff(x)
            End If
        Next x
        ' The rows are sorted only after they are filled, and each row keeps its Tag, so saving
        ' still maps every row to the right staff entry.
        dgvEmails.Sort(dgvEmails.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
        Dim frm As Form = Me
        Helpers2.SkinModule.SkinFormAndFitScreen(frm, True)
    End Sub

    Private Sub frmEmailRosters_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

End Class
End Namespace
