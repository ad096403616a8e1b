' Lists staff names and email addresses in a grid for editing, saves the edited addresses back to
' the staff data, and can then open the roster email dialog. The Shown handler reads staff into
' the two StaffList fields and adds one row per item of mdgnStaff_Terminated for which
' IsTerminated is False. Each row stores the item's Code in its Tag. SaveEmailAddresses walks the
' rows, finds each item again by that code, and updates or clears its Email. It then writes both
' lists out. Both buttons run the save first and go on only if it returns True.
Imports ObsaTo.Core
Imports WelroDex.StaffUtilsv2_0
Imports WelroDex.StaffUtilsv2_0._StaffListItem
Imports WelroDex.Cloud.Session

Namespace WelroDex
Public Class frmEmailRosters_API

    ''' <summary>
    ''' Filled by ReadStaff in the Shown handler and passed back to WriteStaffAPI2_0 on every save.
    ''' </summary>
    Private mdgnStaff As StaffList
    ''' <summary>
    ''' Source of the grid rows and target of edited emails; a row maps to an item through the Code
    ''' held in the row Tag.
    ''' </summary>
    Private mdgnStaff_Terminated As StaffList

    ''' <summary>
    ''' Both branches close the form only when SaveEmailAddresses returns True, so an invalid
    ''' address leaves the form open for correction.
    ''' </summary>
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        'save the email addresses, then close the form
        If btnSendRoster.Text = "Save" Then
            If Not SaveEmailAddresses() Then
                Exit Sub
            End If
            SaveEmailAddresses()
            Close()
        Else
            If SaveEmailAddresses() Then
                Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The roster dialog opens modally only after a save with no invalid addresses, and Using
    ''' disposes it once it closes.
    ''' </summary>
    Private Sub btnSendRoster_Click(sender As System.Object, e As System.EventArgs) Handles btnSendRoster.Click
        If SaveEmailAddresses() Then
            Using Form As New frmEmailRoster()
                Form.ShowDialog(Me)
            End Using
        End If
    End Sub

    Private Sub ShowEmailRosterDialog(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If SaveEmailAddresses() Then
            Dim Form As New frmEmailRoster()
            Form.ShowDialog(Me)
        End If
    End Sub

    Private Function SaveEmailAddresses() As Boolean

        Dim ReturnValue As Boolean
        Dim strErrors As String
        Dim I As Integer
        Dim strEmail As String
        Dim J As Integer
        Dim iIndex As Integer

        ReturnValue = True
        strErrors = ""

        ' Cells(0) holds the display name and Cells(1) the email, matching the layout built in the
        ' Shown handler.
        For I = 0 To dgvEmails.Rows.Count - 1

            strEmail = CStr(dgvEmails.Rows(I).Cells(1).Value)

            'Do we have an email?
            If Not String.IsNullOrEmpty(strEmail) Then
                If _comodMain.CheckEmailAddress(strEmail, False) Then
                    ' A row whose Tag code is not found in the list is skipped rather than failing
                    ' the save.
                    J = modAPIStaffv2_0.IndexOf(mdgnStaff_Terminated, CStr(dgvEmails.Rows(I).Tag), False)
                    If J = -1 Then
                        Continue For
                    End If
                    mdgnStaff_Terminated.Items(J).Email = strEmail
                Else
                    'Register the error and continue on, so the user
                    'doesn't lose the other entries because of a bad one.
                    strErrors += dgvEmails.Rows(I).Cells(0).Value & ": " & strEmail & vbCrLf
                    ' Two rejected rows give two "Name: address" lines in one message, and the
                    ' result becomes False.
                    ReturnValue = False
                End If
            Else
                ' An emptied cell clears the stored email instead of keeping the old one.
                iIndex = modAPIStaffv2_0.IndexOf(mdgnStaff_Terminated, CStr(dgvEmails.Rows(I).Tag), False)
                If iIndex = -1 Then
                    Continue For
                End If
                mdgnStaff_Terminated.Items(iIndex).Email = ""
            End If
        Next

        If strErrors <> "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "The following email addresses are not valid:" & vbCrLf & strErrors, MsgBoxStyle.OkOnly, Nothing)
        End If

        'Write the updated object back to disk.
        _comodSerialise.WriteStaffAPI2_0(Me, _comodFiles.GarviDex.Sites(0).SiteName, False, mdgnStaff, mdgnStaff_Terminated, True, False)

        ' The write above runs even when some addresses were rejected, so valid rows are still
        ' saved; False only stops callers from closing the form or opening the dialog.
        Return ReturnValue

    End Function

    Private Sub frmEmailRosters_API_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub frmEmailRosters_API_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Dim I As Integer
        Dim lintLast As Integer
        Dim intRow As Integer

        ' The title selects the mode: for "Email Rosters" the send button is hidden and the cancel
        ' button is relabelled Save.
        If Me.Text = "Email Rosters" Then
            Me.btnSendRoster.Visible = False
            Me.btnCancel.Text = "Save"
        End If

        Me.dgvEmails.AlternatingRowsDefaultCellStyle.BackColor = Color.FromArgb(_comodFiles.Colours.Standard.AlternateRowBackColour)

        If _comodSerialise.ReadStaff(Me, _comodMain.gbUsingSiteLevelDepartments, False,
                 _comodFiles.GarviDex.Sites(0).SiteName, Nothing, mdgnStaff, mdgnStaff_Terminated,
                 False, False, False, True, True, False, True, Nothing, False) Then

            lintLast = mdgnStaff_Terminated.Items.Count - 1

            'fill the grid with staff names and emails
            For I = 0 To lintLast
                ' Items for which IsTerminated returns True get no row, so their emails cannot be
                ' edited here.
                If modAPIStaffListItem.IsTerminated(mdgnStaff_Terminated.Items(I)) Then
                    Continue For
                End If

                intRow = Me.dgvEmails.Rows.Add()

                Me.dgvEmails.Rows(intRow).Cells(0).Value = modAPIStaffListItem.FullName(modSession.Username,
                                                                                   mdgnStaff_Terminated.Items(I),
                                                                                   Not _comodFiles.LocOpts.ShowSurnameLast,
                                                                                   True,
                                                                                   _comodMain.UsingXero(False),
                                                                                   _comodMain.IsPayroll(),
                                                                                   False, False, False, False)
                Me.dgvEmails.Rows(intRow).Cells(0).Style.BackColor = SystemColors.ButtonFace
                Me.dgvEmails.Rows(intRow).Cells(1).Value = mdgnStaff_Terminated.Items(I).Email

                ' Centrally overridden emails are shown but locked against editing.
                If mdgnStaff_Terminated.Items(I).CentralOverrides.Email Then
                    Me.dgvEmails.Rows(intRow).Cells(1).ReadOnly = True
                End If

                ' Because the row holds the code, SaveEmailAddresses can still match it to its
                ' item after the sort below reorders the rows.
                Me.dgvEmails.Rows(intRow).Tag = mdgnStaff_Terminated.Items(I).Code
            Next

            dgvEmails.Sort(dgvEmails.Columns(0), System.ComponentModel.ListSortDirection.Ascending)

            Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
        Else
            ' If reading the staff data fails, the form closes without filling the grid.
            Close()
        End If
    End Sub
End Class
End Namespace
