' Keeps a qualification list grid and an employee grid in step. Each qualification becomes one row
' in grdQualifications and three columns in grdEmployee: a checkbox plus issued and valid date
' columns, all tagged with the qualification's key. ApplySiteAccess fills the employee rows for
' one site and, under central control, either filters them or locks them, depending on whether
' this location is the payroll bureau. UpdateControlAccess sets the button states and calls
' RefreshEmployeeGrid, which hides every employee column but the first and the selected
' qualification's three.
Namespace WelroDex
Partial Public Class frmQualification_API
    Inherits Form

#Region "CLASSES\VARIABLES"

#End Region

#Region "SUBS\FUNCTIONS"

    ''' <summary>
    ''' Rebuilds the qualification rows from _payDetails2.Qualifications in key order and appends
    ''' the matching employee columns. The last cell holds the notice period in weeks, so a
    ''' NotifyDays.Value of 28 shows as 4.
    ''' </summary>
    Private Sub BuildQualificationGrid()

        Dim k, cIndex As Integer
        Dim fBka, fCol As Color

        grdQualifications.usrRows.Clear()

        'create a column for each qualification
        For k = 0 To _payDetails2.Qualifications.Count - 1

            'key
            Dim strKey As String = _payDetails2.Qualifications.Keys(k)

            'colours
            Call _comodFiles.Colours.GetQualificationColours(strKey, fBka, fCol)

            'rows
            grdQualifications.usrRows.Add(strKey, fBka, fCol, {strKey, _payDetails2.Qualifications(strKey).RequiresRenewal, _payDetails2.Qualifications(strKey).NotifyDays.Set, _payDetails2.Qualifications(strKey).NotifyDays.Value / 7})

            'employee columns 
            grdEmployee.usrColumns.Add(120, strKey, uctGrid.enumType.CHECKBOX, False, strKey, Nothing)

            'emp issued\valid date
            grdEmployee.usrColumns.Add(180, strKey & UIConstants.CELL_DELIMITER & "Issued", uctGrid.enumType.DATE, False, strKey, Nothing)
            ' The three columns share strKey as their tag, which is how RefreshEmployeeGrid shows
            ' or hides them together.
            grdEmployee.usrColumns.Add(180, strKey & (UIConstants.CELL_DELIMITER & "Valid"), uctGrid.enumType.DATE, False, strKey, Nothing)

            'colour the rows of this qualification
            For cIndex = 0 To grdQualifications.usrRows.Count - 1
                ' Matches rows by their first cell, which holds the qualification name, and
                ' recolours each match with this qualification's colour pair.
                If grdQualifications.usrCells(0, cIndex).Value = _payDetails2.Qualifications.Keys(k) Then
                    grdQualifications.usrRows(cIndex).BackColour = fCol
                    grdQualifications.usrRows(cIndex).ForeColour = fBka
                End If
            Next

        Next
    End Sub

    Private Sub ApplySiteAccess(ByVal TermSite As String)

        grdEmployee.usrRows.Clear()

        For r As Integer = 0 To _comodFiles.StaffAPI.Items.Count - 1

            'centrally controlled at the bureau - only staff of this site
            If chkCentralControl.Checked AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                ' Under central control at the bureau, staff with no sites are skipped, and the
                ' rest are kept only when their first listed site equals TermSite.
                If _comodFiles.StaffAPI.Items(r).Sites.Count <= 0 Then Continue For
                If _comodFiles.StaffAPI.Items(r).Sites(0) <> TermSite Then Continue For
            End If

            'current staff only
            If Not _comodFiles.StaffAPI.Items(r).TerminationDate.Set Then
                ' Staff with a termination date set are left out, so the grid lists current staff
                ' only.
                PopulateQualificationGrid(_comodFiles.StaffAPI.Items(r), TermSite)
            End If

        Next

        'centrally controlled - lock the grid away from the bureau
        If _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso Not _comodFiles.GarviDex.ThisLocationIsPayrollBureau AndAlso chkCentralControl.Checked Then
            ' Away from the bureau, central control makes every cell of every populated row
            ' read-only, so this must run after the rows are filled.
            For kRowIndex As Integer = 0 To grdEmployee.usrRows.Count - 1
                For kColIndex As Integer = 0 To grdEmployee.usrColumns.Count - 1
                    grdEmployee.usrCells(kColIndex, kRowIndex).ReadOnly = True
                Next
            Next
        End If

        ' Sorts ascending on the first column once all rows are in.
        grdEmployee.usrSort(0, SortOrder.Ascending, -1)

    End Sub

    ''' <summary>
    ''' Opens the create dialog, using the frmNewLookQualificationCreate variant while
    ''' AppSettings.ControlHelpers.CaptureInProgress is set. On OK it registers the code, adds the
    ''' row and its three employee columns, selects the new row and refreshes the visible columns.
    ''' </summary>
    Private Sub AddQualificationClick(ByVal sender As Object, ByVal e As EventArgs)

        Dim EditName As String
        Dim ix As Integer

        Dim _QualCreate As frmQualificationCreate
        If AppSettings.ControlHelpers.CaptureInProgress Then
            _QualCreate = New frmNewLookQualificationCreate
        Else
            _QualCreate = New frmQualificationCreate
        End If

        'show
        If _QualCreate.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            'add to row template
            EditName = _comodFiles.Qualification.CheckAddCode("", _QualCreate.txtQualification.Text) 'to add to the grid

            ' The row and columns are tagged with the code returned by CheckAddCode, while the
            ' captions and the colour match below use the typed name.
            grdQualifications.usrRows.Add(EditName, _QualCreate.bForeColor, _QualCreate.bBackColor, {_QualCreate.txtQualification.Text, _QualCreate.chkRequireRenewal.Checked, _QualCreate.chkShowNotification(False), _QualCreate.updNotificationMonths.Value})

            'add to the grid template
            grdEmployee.usrColumns.Add(120, _QualCreate.txtQualification.Text, uctGrid.enumType.CHECKBOX, False, EditName, Nothing)

            'emp issued\valid date
            grdEmployee.usrColumns.Add(180, _QualCreate.txtQualification.Text & UIConstants.CELL_DELIMITER & "Issued", uctGrid.enumType.DATE, False, EditName, Nothing)
            grdEmployee.usrColumns.Add(180, _QualCreate.txtQualification.Text & (UIConstants.CELL_DELIMITER & "Valid"), uctGrid.enumType.DATE, False, EditName, Nothing)

            'colour the rows of this qualification
            For ix = 0 To grdQualifications.usrRows.Count - 1
                ' At the payroll bureau this colouring step matches nothing, so no row is
                ' recoloured.
                If grdQualifications.usrCells(0, ix).Value = _QualCreate.txtQualification.Text AndAlso Not _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                    grdQualifications.usrRows(ix).BackColour = _QualCreate.bBackColor
                    grdQualifications.usrRows(ix).ForeColour = _QualCreate.bForeColor
                End If
            Next

            'select the new qualification
            grdQualifications.usrCells(0, grdQualifications.usrRows.Count - 1).Selected = True

            RefreshEmployeeGrid()
        End If

        ' Disposed whether or not the dialog was accepted, since a form shown with ShowDialog is
        ' not disposed when it closes.
        _QualCreate.Dispose()

    End Sub

    ''' <summary>
    ''' Delete is enabled unless qualifications are centrally controlled and this location is not
    ''' the bureau. Edit is always enabled, and the employee columns are then refreshed for the
    ''' current selection.
    ''' </summary>
    Private Sub UpdateControlAccess(ByVal sender As Object, ByVal RowIndex As Integer, ByVal ColIndex As Integer)

        'centrally controlled - no delete away from the bureau
        btnDelete.Enabled = Not _payDetails2.QualsControlledByCentral OrElse _comodFiles.GarviDex.ThisLocationIsPayrollBureau
        btnEdit.Enabled = True

        RefreshEmployeeGrid()

    End Sub

    Private Sub RefreshEmployeeGrid()

        ' Needs at least one qualification row and more than the first column. Column 0 is never
        ' hidden because the loop starts at 1.
        If grdEmployee.usrColumns.Count > 1 AndAlso grdQualifications.usrRows.Count > 0 Then

            'show only the columns of the selected qualification
            For kColIndex As Integer = 1 To grdEmployee.usrColumns.Count - 1
                ' A column stays visible only when its tag equals the tag of the first selected
                ' qualification row.
                If Not (grdEmployee.usrColumns(kColIndex).Tag = grdQualifications.usrSelectedRows(0).Tag) Then
                    grdEmployee.usrColumns(kColIndex).Visible = False
                Else
                    grdEmployee.usrColumns(kColIndex).Visible = True
                End If
            Next

        End If

    End Sub

#End Region


    ''' <summary>
    ''' Joins a qualification's name to the caption of its issued and valid date columns.
    ''' </summary>
    Private NotInheritable Class UIConstants
        ''' <summary>
        ''' A single space, so a qualification named First Aid gets the columns "First Aid Issued"
        ''' and "First Aid Valid".
        ''' </summary>
        Public Const CELL_DELIMITER As String = " "
    End Class
End Class

End Namespace
