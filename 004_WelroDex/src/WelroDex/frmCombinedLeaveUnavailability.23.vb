' Handles clicks and option changes on the combined leave and unavailability form. Clicking the
' attachments cell of a staff-on-leave row writes that row's stored attachments into a folder the
' user picks, then offers to open the first file written. IsPathInsideFolder screens each target
' path, so files resolving outside the chosen folder are not written. The other handlers reload
' the requests grid and then reapply filters, toggle panels and buttons, or store the
' reverse-availability option before restyling.
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Partial Public Class frmCombinedLeaveUnavailability
    Inherits System.Windows.Forms.Form

    Dim ebu As ebutils
    Dim mattsL As SortedList(Of String, ListOfLeaveRequestAttachments)

    Private Sub SaveAttachments(sender As Object, e As EventArgs) Handles grdStaffOnLeave.Click

        ' Look at the attachments grid to see if there are attachments, and which rows are highlighted

        Dim g As C1FlexGrid = sender
        Dim row0 As Integer = g.Row
        Dim col0 As Integer = g.Col

        ' Row 0 is the header row, so header clicks are ignored.
        If row0 <= 0 Then Exit Sub

        Dim rowkey As String = grdStaffOnLeave.Rows(row0)("rowkey")
        Dim attcol As Integer = g.Cols("attachments").Index

        If col0 <> attcol Then Exit Sub

        Dim lst As ListOfLeaveRequestAttachments = Nothing

        If grdStaffOnLeave(row0, col0) Is Nothing Then Exit Sub
        ' Only a cell whose text equals this lookup string counts as having attachments; the row's
        ' "rowkey" must also exist in _attachments.
        If _utils.DBValue(grdStaffOnLeave(row0, col0)).ToString() <> LookupString(682200) Then Exit Sub

        If Me._attachments.ContainsKey(rowkey) = False Then Exit Sub

        lst = _attachments(rowkey)

        ' Ask where the user wants the files saved

        Dim frm As New FolderBrowserDialog
        If frm.ShowDialog() <> DialogResult.OK Then
            Exit Sub
        End If

        Dim savefolder As String = frm.SelectedPath
        Dim staffname As String = grdStaffOnLeave.Rows(grdStaffOnLeave.Row)("displayname")
        Dim requesttype As String = CStr(grdStaffOnLeave(grdStaffOnLeave.Row, "value"))

        Dim datecol As String = StringResources2.StringTable.GetMessageText(494546)
        ' The date is read from whichever date column heading matches the by-day setting.
        If Me.chkShowByDay.Checked Then
            datecol = StringResources2.StringTable.GetMessageText(682116)
        End If

        Dim requestdate As String = Format(grdStaffOnLeave(grdStaffOnLeave.Row, datecol), LookupString(17108))
        Dim firstfile As String = ""

        Dim cmax As Integer = lst.Items.Count() - 1
        Dim c As Integer = 0
        While c <= cmax

            Dim lrar As LeaveRequestAttInfo = lst.Items(c)
            Dim filebytes() As Byte = Convert.FromBase64String(lrar.rawb64)

            ' Builds the name from a prefix, then staff name, request type, formatted date and the
            ' stored file name, joined by underscores, for example prefix +
            ' "Name_Type_Date_scan.pdf".
            Dim savefilename As String = LookupString(685006) & staffname & "_" & requesttype & "_" _
                                & requestdate & "_" & lrar.filename
            savefilename = savefolder & "\" & savefilename

            ' An attachment whose name resolves outside the folder, such as one containing "..\",
            ' is skipped without notice. Only the first file actually written is remembered for
            ' opening.
            If IsPathInsideFolder(savefolder, savefilename) Then

                My.Computer.FileSystem.WriteAllBytes(savefilename, filebytes, False)

                If firstfile = "" Then
                    firstfile = savefilename
                End If

            End If

            c = c + 1

        End While

        ' The prompt comes after all files are written, so declining still leaves them saved.
        If MessageBox.Show(Me, LookupString(685044), "Save attachments", MessageBoxButtons.YesNo) <> DialogResult.Yes Then
            Exit Sub
        End If

        Process.Start(firstfile)

    End Sub

    Private Shared Function IsPathInsideFolder(folder As String, candidate As String) As Boolean
        Dim root As String = System.IO.Path.GetFullPath(folder)
        ' Adding the trailing separator stops "C:\Docs" from matching "C:\Docs2\a.pdf": the root
        ' "C:\Docs\" is not a prefix of that path. The comparison ignores case.
        If Not root.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()) Then
            root &= System.IO.Path.DirectorySeparatorChar
        End If
        Dim full As String = System.IO.Path.GetFullPath(candidate)
        Return full.StartsWith(root, StringComparison.OrdinalIgnoreCase)
    End Function

    Private Sub RefreshLeaveView(sender As Object, e As EventArgs) Handles chkSelectAllRequestsOld.CheckedChanged
        ' Negates the values in the named column of the confirmed/declined grid.
        GridRowUtilities.GridRowHelper.NegateColumnValues(Me.grdConfirmedDeclinedRequests, LookupString(320574), True)
    End Sub

    Private Sub LoadAndFilterRequests(sender As Object, e As EventArgs)
        Me.LoadRequestsGrid(True, False)
        Me.ApplyFilters()
    End Sub

    Private Sub LoadThenFilter(sender As Object, e As EventArgs)
        Me.LoadRequestsGrid(True, False)
        Me.ApplyFilters()
    End Sub

    Private Sub RefreshRequestsGrid(sender As Object, e As EventArgs)
        Me.LoadRequestsGrid(True, True)
        Me.ApplyFilters()
    End Sub

    Private Sub SetRowButtonStates(sender As Object, e As EventArgs)
        Dim row0 As Integer = Me.grdAvailability.Row
        Dim col0 As Integer = Me.grdAvailability.Col

        ' Ignores the header row and a missing column selection; otherwise enables edit and delete
        ' and shows the selected entry's detail.
        If row0 < 1 Or col0 < 0 Then Exit Sub

        Me.btnAvailDelete.Enabled = True
        Me.btnAvailEdit.Enabled = True
        Me.ShowAvailabilityDetail()
    End Sub

    Private Sub CloseForm(sender As Object, e As EventArgs)
        Me.Close()
    End Sub

    Friend Shared Sub CloseForm(ByVal form As Object)
        Global.Availability.Dialogs.AvailabilityForm.CloseForm(form)
    End Sub

    Private Sub ReloadRequests(sender As Object, e As EventArgs)
        Me.LoadRequestsGrid(True, True)
        Me.ApplyFilters()
    End Sub

    Private Sub LoadLeaveOptions(sender As Object, e As EventArgs)
        ' Options are read first so that writing them back keeps the other settings and changes
        ' only ReverseAvailability; styles are then reapplied.
        _comodSerialise.ReadLocOpts(Me)
        _comodFiles.LocOpts.Control.ReverseAvailability = Me.chkReverse.Checked
        _comodSerialise.WriteLocOpts(Me)
        Me.ApplyAvailabilityStyles()
    End Sub

    Private Sub mnuRestrictionRules_Click(sender As Object, e As EventArgs)
        Dim fRule As frmSportalLeaveRequestRestrictions

        ' Currently it is just a form to show the rules

        fRule = New frmSportalLeaveRequestRestrictions
        Helpers2.SkinModule.SkinFormAndFitScreen(fRule, True)
        fRule.ShowDialog(Me)

    End Sub

    Private Sub UpdateRequestsPanelVisibility(sender As Object, e As EventArgs)

        ' The requests panel's visibility follows the checkbox.
        If Me.chkShowRequestsGrid.Checked Then
            Me.pnlRequests.Visible = True
            Exit Sub
        End If

        Me.pnlRequests.Visible = False

    End Sub
End Class
End Namespace
