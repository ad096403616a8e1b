' Manages the staff import list: bulk check actions, hiding of the base-rate column, and setup of
' extra pay-group columns. Each bulk action detaches OnStaffItemChecked, sets every row's Checked
' flag (all on, all off, or on only where the row's BackColor is one given colour), then
' reattaches the handler and calls analyzeStaff once. OnStaffItemChecked reruns analyzeStaff for
' single checks unless ImportOk is set. BuildPayGroupColumns either appends list columns taken
' from the current award groups or just records the current pay group, depending on the payroll
' format. Closing the form calls PutBackSTA.
Namespace WelroDex
Partial Public Class frmImportMeridianStaff_API
    Inherits System.Windows.Forms.Form

#Region "---------[ Form Events ]--------------------------------------------------------------------"

    Private Sub OnStaffFormClosed(sender As Object, e As FormClosedEventArgs)
        PutBackSTA()
    End Sub

    Public Sub HideBaseRate()
        Try
            ' System engineers skip every test below and keep the column. Otherwise only users who
            ' are neither admins nor allowed SEE_ADMIN_FINANCIALS get it hidden.
            If Not IsSystemEngineer(_comodFiles.Access) Then
                If _comodFiles.Access.IsAdmin = True Then
                    '// Since they are an administrator, allow them to see the base rate regardless of roles
                ElseIf _comodFiles.Access.Allowed(enumUserPerm.SEE_ADMIN_FINANCIALS) = True Then
                Else
                    ' A width of 0 hides the column without removing it, so the column count and
                    ' indexes stay the same.
                    colBaseRate.Width = 0
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

    Private Sub CheckAllStaff(sender As Object, e As EventArgs)
        Dim x As Integer

        ' Detaching first stops each Checked change from running analyzeStaff. With 50 rows that
        ' would be 50 runs instead of the single call after the loop.
        RemoveHandler lvwStaff.ItemChecked, AddressOf OnStaffItemChecked
        For x = 0 To lvwStaff.Items.Count - 1
            lvwStaff.Items(x).Checked = True
        Next x
        AddHandler lvwStaff.ItemChecked, AddressOf OnStaffItemChecked
        analyzeStaff()
    End Sub

    Private Sub btnUntick_Click(sender As Object, e As EventArgs)
        Dim x As Integer

        RemoveHandler lvwStaff.ItemChecked, AddressOf OnStaffItemChecked
        For x = 0 To lvwStaff.Items.Count - 1
            lvwStaff.Items(x).Checked = False
        Next x
        AddHandler lvwStaff.ItemChecked, AddressOf OnStaffItemChecked
        analyzeStaff()
    End Sub

    Private Sub RefreshBlueHighlights(sender As Object, e As EventArgs)
        Dim x As Integer

        RemoveHandler lvwStaff.ItemChecked, AddressOf OnStaffItemChecked

        For x = 0 To lvwStaff.Items.Count - 1
            ' Rows of any other colour are unchecked, so this replaces the current selection
            ' rather than adding to it.
            lvwStaff.Items(x).Checked = (lvwStaff.Items(x).BackColor = Color.Blue)
        Next x

        AddHandler lvwStaff.ItemChecked, AddressOf OnStaffItemChecked
        analyzeStaff()
    End Sub

    Private Sub PaintRowBackColors(sender As Object, e As EventArgs)
        Dim x As Integer

        RemoveHandler lvwStaff.ItemChecked, AddressOf OnStaffItemChecked

        For x = 0 To lvwStaff.Items.Count - 1
            ' As with the blue pass, only orange rows end up checked.
            lvwStaff.Items(x).Checked = (lvwStaff.Items(x).BackColor = Color.Orange)
        Next x

        AddHandler lvwStaff.ItemChecked, AddressOf OnStaffItemChecked
        analyzeStaff()
    End Sub

    Private Sub ResetRowBackColors(sender As Object, e As EventArgs)
        Dim x As Integer

        RemoveHandler lvwStaff.ItemChecked, AddressOf OnStaffItemChecked
        For x = 0 To lvwStaff.Items.Count - 1
            ' Only green rows end up checked, and all others are cleared.
            lvwStaff.Items(x).Checked = (lvwStaff.Items(x).BackColor = Color.Green)
        Next x

        AddHandler lvwStaff.ItemChecked, AddressOf OnStaffItemChecked
        analyzeStaff()
    End Sub

    Private Sub BuildPayGroupColumns(sender As Object, e As EventArgs)
        Dim x As Integer
        Dim z As Integer
        Dim i As Integer
        Dim q As Integer
        Dim lclsGroup As clGroups.clPayGroup
        Dim lclsClockInGroup As clGroups.clPayGroup
        Dim lclsCol As clGroups.clColumn
        Dim lclsClockInCol As clGroups.clColumn

        ' Only the ASCENDER format adds columns. Every other format just stores the pay group in
        ' effect now.
        If _softwareSettings.PayrollFormat = modEnums.enmPayrollFormat.ASCENDER Then
            For x = 0 To _awardGroups.Count - 1
                ' Each award group is read as the version in effect at the current time.
                lclsGroup = CType(GetGroupAt(_awardGroups.Values(x), Now), clGroups.clPayGroup)
                For z = 0 To lclsGroup.Columns.Count - 1
                    lclsCol = lclsGroup.Columns(z)
                    If lclsCol.IsOpt Then
                        ' BooleanColumnNames removes duplicates across groups: if two groups both
                        ' have an optional column named X, the list gets one X column.
                        If Not BooleanColumnNames.Contains(lclsCol.NameOrAlias()) Then
                            BooleanColumnNames.Add(lclsCol.NameOrAlias())
                            lvwStaff.Columns.Add(lclsCol.NameOrAlias())
                        End If
                    End If
                    lclsCol = Nothing
                Next z
            Next x

            ' This pass runs after the first loop, so rate columns always come after all
            ' optional-flag columns.
            For i = 0 To _awardGroups.Count - 1
                lclsClockInGroup = CType(GetGroupAt(_awardGroups.Values(i), Now), clGroups.clPayGroup)
                For q = 0 To lclsClockInGroup.Columns.Count - 1
                    lclsClockInCol = lclsClockInGroup.Columns(q)
                    If lclsClockInCol.UseAltRate Then
                        ' Only columns with UseAltRate qualify. RateColumnNames removes duplicate
                        ' names the same way as the first loop.
                        If Not RateColumnNames.Contains(lclsClockInCol.NameOrAliasOrAltBaseRate()) Then
                            RateColumnNames.Add(lclsClockInCol.NameOrAliasOrAltBaseRate())
                            lvwStaff.Columns.Add(lclsClockInCol.NameOrAliasOrAltBaseRate())
                        End If
                    End If
                    lclsClockInCol = Nothing
                Next q
            Next i
        Else
            _selectedPayGroup = _comodFiles.Groups.GetPayGroupAt(Now)
        End If

    End Sub

    Private Sub OnStaffItemChecked(sender As Object, e As ItemCheckedEventArgs)
        ' While ImportOk is true, individual checks don't trigger analysis.
        If ImportOk Then Exit Sub

        analyzeStaff()

    End Sub

    Private Sub RestoreCheckStates(sender As Object, e As EventArgs)
        Dim x As Integer

        RemoveHandler lvwStaff.ItemChecked, AddressOf OnStaffItemChecked

        For x = 0 To lvwStaff.Items.Count - 1
            ' Only red rows end up checked.
            lvwStaff.Items(x).Checked = (lvwStaff.Items(x).BackColor = Color.Red)
        Next x

        AddHandler lvwStaff.ItemChecked, AddressOf OnStaffItemChecked
        analyzeStaff() ' update the label counts
    End Sub

End Class
End Namespace
