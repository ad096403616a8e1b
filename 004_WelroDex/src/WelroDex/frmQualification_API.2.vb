' Fills an employee-by-qualification grid and lets the user edit the selected qualification
' definition. PopulateQualificationGrid adds one employee row to grdEmployee. It fills that row
' from the roster helpers, first for the given site and then, under central control at a payroll
' bureau, from the employee's other sites. EditSelectedQualification opens an edit dialog for the
' selected grdQualifications row. It writes the result back to that row, to matching row colours
' and to the grdEmployee headers. Both methods rely on grdEmployee's layout: from column 1, each
' qualification takes three adjacent columns, and the first of them carries the qualification code
' in its Tag.
Namespace WelroDex
Partial Public Class frmQualification_API
    Inherits Form

    Private Sub PopulateQualificationGrid(ByVal eEmployee As ObsaTo.Core.StaffListItem, ByVal eSite As String)
        Dim QualList As List(Of String)
        Dim iQualKeys As Integer
        Dim sQualification As String
        Dim iCol As Integer
        Dim Qual As ObsaTo.Core.Qualification
        Dim PCounter As Integer
        Dim iQualVal As Integer
        Dim sData As String
        Dim iEmpCol As Integer
        Dim newData As ObsaTo.Core.Qualification

        ' The row starts with only the formatted name. Every later write targets usrRows.Count -
        ' 1, so this assumes the new row is the last row.
        grdEmployee.usrRows.Add(eEmployee.Code, New Object() {StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(eSite, eEmployee, Not _comodFiles.LocOpts.ShowSurnameLast, False, False, _comodFiles.GarviDex.ThisLocationIsPayrollBureau, False, False, False, False)})

        ' Collects the codes already filled for this employee, so that values from other sites
        ' never overwrite them.
        QualList = New List(Of String)

        ' The For bound is evaluated once, but GetQualifications is called again for each key
        ' lookup. The loop walks its keys as qualification codes.
        For iQualKeys = 0 To RosterRules2.StaffRosterHelpers.GetQualifications(eSite, eEmployee.Code).Count - 1
            sQualification = RosterRules2.StaffRosterHelpers.GetQualifications(eSite, eEmployee.Code).Keys(iQualKeys)

            ' Visits only the first column of each group, e.g. 1, 4, 7. Offsets +1 and +2 hold the
            ' attained and expiry dates.
            For iCol = 1 To grdEmployee.usrColumns.Count - 1 Step 3
                ' A code missing from _payDetails2.Qualifications has no column group and is
                ' skipped.
                If _payDetails2.Qualifications.ContainsKey(sQualification) Then
                    If grdEmployee.usrColumns(iCol).Tag = sQualification Then
                        grdEmployee.usrCells(iCol, grdEmployee.usrRows.Count - 1).Value = RosterRules2.StaffRosterHelpers.InQualification(eSite, eEmployee.Code, sQualification)
                        Qual = RosterRules2.StaffRosterHelpers.GetQualifications(eSite, eEmployee.Code)(sQualification)

                        ' A date is written only when its Set flag is true. An unset date leaves
                        ' the cell as it was.
                        If Qual.Attained.Set = True Then
                            grdEmployee.usrCells(iCol + 1, grdEmployee.usrRows.Count - 1).Value = Qual.Attained.Value
                        End If

                        If Qual.Expiry.Set = True Then
                            grdEmployee.usrCells(iCol + 2, grdEmployee.usrRows.Count - 1).Value = Qual.Expiry.Value
                        End If

                        If Not QualList.Contains(sQualification) Then
                            QualList.Add(sQualification)
                        End If

                        Qual = Nothing
                    End If
                End If
            Next
        Next

        ' The second pass runs only when central control is checked and this location is a payroll
        ' bureau.
        If chkCentralControl.Checked Then
            If _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                For PCounter = 0 To eEmployee.Sites.Count - 1
                    ' Skips the site already handled by the first pass.
                    If Not eEmployee.Sites(PCounter) = eSite Then
                        For iQualVal = 0 To RosterRules2.StaffRosterHelpers.GetQualifications(CStr(eEmployee.Sites(PCounter)), eEmployee.Code).Count - 1
                            sData = RosterRules2.StaffRosterHelpers.GetQualifications(CStr(eEmployee.Sites(PCounter)), eEmployee.Code).Keys(iQualVal)

                            ' For a code not found at eSite, the first other site in
                            ' eEmployee.Sites order that has it supplies the values.
                            If Not QualList.Contains(sData) Then
                                For iEmpCol = 1 To grdEmployee.usrColumns.Count - 1 Step 3
                                    If _payDetails2.Qualifications.ContainsKey(sData) Then
                                        If grdEmployee.usrColumns(iEmpCol).Tag = sData Then
                                            grdEmployee.usrCells(iEmpCol, grdEmployee.usrRows.Count - 1).Value = RosterRules2.StaffRosterHelpers.InQualification(CStr(eEmployee.Sites(PCounter)), eEmployee.Code, sData)
                                            newData = RosterRules2.StaffRosterHelpers.GetQualifications(CStr(eEmployee.Sites(PCounter)), eEmployee.Code)(sData)

                                            If newData.Attained.Set = True Then
                                                grdEmployee.usrCells(iEmpCol + 1, grdEmployee.usrRows.Count - 1).Value = newData.Attained.Value
                                            End If

                                            If newData.Expiry.Set = True Then
                                                grdEmployee.usrCells(iEmpCol + 2, grdEmployee.usrRows.Count - 1).Value = newData.Expiry.Value
                                            End If

                                            ' No duplicate check is needed here, because the
                                            ' Contains test above already excludes codes in
                                            ' QualList.
                                            QualList.Add(sData)
                                            newData = Nothing
                                        End If
                                    End If
                                Next
                            End If
                        Next
                    End If
                Next
            End If
        End If
    End Sub

    Private Sub OnFormLoad(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The form closes as soon as its load event runs.
        Me.Close()
    End Sub

    Private Sub OnEditButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        EditSelectedQualification()
    End Sub

    Private Sub EditSelectedQualification()
        Dim i As Integer
        Dim sQualCode As String
        Dim sQualification As String
        Dim bRequireRenewal As Boolean
        Dim bShowNotification As Boolean
        Dim iNotificationMonths As Integer
        Dim shadeColor As Color
        Dim foreColor As Color
        Dim fUpdate As frmQualificationCreate
        Dim j As Integer

        ' With no selection, a message is shown and nothing is changed.
        If grdQualifications.usrSelectedRows.Count = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringResources2.StringTable.GetMessageText(378732), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        ' The row Tag holds the code. Cells 0 to 3 hold the name, the renewal flag, the
        ' notification flag and the notification months.
        sQualCode = CStr(grdQualifications.usrSelectedRows(0).Tag)
        sQualification = CStr(grdQualifications.usrSelectedRows(0).Cells(0).Value)
        bRequireRenewal = CBool(grdQualifications.usrSelectedRows(0).Cells(1).Value)
        bShowNotification = CBool(grdQualifications.usrSelectedRows(0).Cells(2).Value)
        iNotificationMonths = CInt(grdQualifications.usrSelectedRows(0).Cells(3).Value)
        shadeColor = grdQualifications.usrSelectedRows(0).DefaultCellStyle.BackColor
        foreColor = grdQualifications.usrSelectedRows(0).DefaultCellStyle.ForeColor

        ' Both dialog variants receive the same values. fUpdate is typed as
        ' frmQualificationCreate, so the new-look form has to be assignable to that type.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            fUpdate = New frmNewLookQualificationCreate(sQualCode, sQualification, bRequireRenewal, bShowNotification, iNotificationMonths, shadeColor, foreColor)
        Else
            fUpdate = New frmQualificationCreate(sQualCode, sQualification, bRequireRenewal, bShowNotification, iNotificationMonths, shadeColor, foreColor)
        End If

        ' The colours are read back from these fields after the dialog closes, so any change the
        ' dialog makes to them is applied below.
        fUpdate.bBackColor = shadeColor
        fUpdate.bForeColor = foreColor
        ' Any result other than OK leaves both grids untouched.
        If fUpdate.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If

        grdQualifications.usrSelectedRows(0).Cells(0).Value = fUpdate.txtQualification.Text
        grdQualifications.usrSelectedRows(0).Cells(1).Value = fUpdate.chkRequireRenewal.Checked
        grdQualifications.usrSelectedRows(0).Cells(2).Value = fUpdate.chkShowNotification(False)
        grdQualifications.usrSelectedRows(0).Cells(3).Value = fUpdate.updNotificationMonths.Value

        For i = 0 To grdQualifications.usrRows.Count - 1
            ' Cell 0 of the selected row already holds the new name, so every row whose name
            ' equals it is recoloured. Outside a payroll bureau, the colours are not changed.
            If grdQualifications(0, i).Value = grdQualifications.usrSelectedRows(0).Cells(0).Value Then
                If Not _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                    grdQualifications.usrRows(i).BackColour = fUpdate.bBackColor
                    grdQualifications.usrRows(i).ForeColour = fUpdate.bForeColor
                End If
            End If
        Next

        ' Renames the header group whose first-column Tag matches the dialog's code, appending
        ' string-table suffixes to the attained and expiry headers. Exit Sub stops after the first
        ' matching group.
        For j = 1 To grdEmployee.usrColumns.Count - 1 Step 3
            If grdEmployee.usrColumns(j).Tag = fUpdate.QualificationCode Then
                grdEmployee.usrColumns(j).HeaderText = fUpdate.txtQualification.Text
                grdEmployee.usrColumns(j + 1).HeaderText = fUpdate.txtQualification.Text & StringResources2.StringTable.GetMessageText(378680)
                grdEmployee.usrColumns(j + 2).HeaderText = fUpdate.txtQualification.Text & StringResources2.StringTable.GetMessageText(378702)
                Exit Sub
            End If
        Next

    End Sub
End Class
End Namespace
