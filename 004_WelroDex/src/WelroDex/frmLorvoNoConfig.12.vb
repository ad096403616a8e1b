' Clears every staff link between the two staff grids once the user confirms. It blanks the link
' columns in memory and empties the pending-match and break lists. It then runs a SQL command,
' built from a template, once for each company found in the first grid, and reloads both grids
' under a waiting overlay.
Imports C1.Win.C1FlexGrid
Imports WelroDex.LorvoNo.BridaToClasses

Namespace WelroDex
Partial Class frmLorvoNoConfig
    Inherits System.Windows.Forms.Form

    Private Sub btnClearLinks_Click(sender As Object, e As EventArgs)
        Dim message As String = StringResources2.StringTable.GetMessageText(665726)
        message &= StringResources2.StringTable.GetMessageText(665968)
        message = message & StringResources2.StringTable.GetMessageText(666160)
        message = message & StringResources2.StringTable.GetMessageText(666206)
        ' Answering No returns before any grid, list or database change.
        If MessageBox.Show(Me, message, StringResources2.StringTable.GetMessageText(666260), MessageBoxButtons.YesNo) = DialogResult.No Then
            Return
        End If

        ' Grids and link columns are paired by index: the first grid clears DomeOperatorId, the
        ' second clears StaffCode.
        Dim grids As List(Of NewFlexGrid) = New NewFlexGrid() {grdBridaToStaff, grdSSStaff}.ToList()
        Dim linkColumns As List(Of String) = New String() {StaffDTNames.DomeOperatorId, StaffDTNames.StaffCode}.ToList()

        _pendingMatchRows.Clear()
        _breakRows.Clear()

        Dim sqlTemplate As String = StringResources2.StringTable.GetMessageText(666278)
        sqlTemplate = sqlTemplate & StringResources2.StringTable.GetMessageText(666430)

        Dim companyIds As New List(Of String)
        For gridIndex As Integer = 0 To grids.Count - 1
            ' Starting at Rows.Fixed skips the header rows.
            For rowIndex As Integer = grids(gridIndex).Rows.Fixed To grids(gridIndex).Rows.Count - 1
                Dim row As Row = grids(gridIndex).Rows(rowIndex)
                row(linkColumns(gridIndex)) = ""
                If gridIndex = 0 Then
                    row(StaffDTNames.OperatorId) = ""
                    Dim companyId As Object = row(StaffDTNames.DomeCompanyId)
                    ' Duplicate ids are skipped, so each company's command runs once.
                    If Not companyIds.Contains(CStr(companyId)) Then
                        companyIds.Add(CStr(companyId))
                    End If
                End If
            Next
        Next

        For companyIndex As Integer = 0 To companyIds.Count - 1
            ' Each pass starts from the unchanged template so its placeholder is still there to
            ' replace.
            Dim sql As String = sqlTemplate
            If companyIds(companyIndex) IsNot Nothing Then
                sql = sql.Replace(StringResources2.StringTable.GetMessageText(666484), companyIds(companyIndex))
                modSportal.Run_SportalSqlCmd(sql)
            End If
        Next

        ' Using disposes the overlay when the reload ends, even if it throws.
        Using waiting As New AppSettings.ControlHelpers.WaitingOverlay(Me)
            LoadStaffGrids()
        End Using

        MessageBox.Show(Me, StringResources2.StringTable.GetMessageText(666502))
    End Sub
End Class
End Namespace
