' Fills a docked statistics grid with two rows of found and new accrual values, then shows the
' diagnostics panel; cell writes depend on the column names set from resource lookups.
Imports System.Data.SqlClient
Imports C1.Win.C1FlexGrid
Namespace WelroDex
Partial Public Class frmImportAccruals
    Inherits Form

    Private Sub InitializeAccrualGrid(ByVal FoundID As Integer, ByVal Arow As Integer, ByVal Accrual_Code As Integer, ByVal AccrualName As Integer, ByVal NewHRs As Integer, ByVal FoundHRs As Integer, ByVal NewAccrualName As Integer, ByVal NewAccural_Code As Integer)

        Dim statsGrid As C1FlexGridBase = CType(GetStatsGrid(Me), C1FlexGridBase)
        With statsGrid
            .Dock = DockStyle.Fill

            ' Cells below are addressed by column name, so each string passed to Item must equal
            ' the name given to that column here, whichever lookup produced it.
            .Cols(0).Name = CStr(GetResourceString(334162))
            .Cols(1).Name = StringResources2.StringTable.GetMessageText(334174)
            .Cols(2).Name = StringResources2.StringTable.GetMessageText(334190)
            .Cols(3).Name = StringResources2.StringTable.GetMessageText(334236)
            .Cols(4).Name = CStr(GetResourceString(334274))
            .Cols(5).Name = CStr(GetResourceString(334322))
            ' The hidden column still holds the row 2 value written below; it is only not
            ' displayed.
            .Cols(5).Visible = False
            .Cols(6).Name = CStr(GetResourceString(334354))

            ' Row 1 carries Arow and Accrual_Code with its other cells blanked, while row 2
            ' carries the found and new values.
            .Item(1, CStr(GetResourceString(334174))) = Arow
            .Item(2, CStr(GetResourceString(334174))) = FoundID
            .Item(1, StringResources2.StringTable.GetMessageText(334236)) = Arow
            .Item(2, CStr(GetResourceString(334236))) = AccrualName
            .Item(1, CStr(GetResourceString(334190))) = ""
            .Item(2, StringResources2.StringTable.GetMessageText(334190)) = NewHRs
            .Item(1, CStr(GetResourceString(334274))) = ""
            .Item(2, CStr(GetResourceString(334274))) = NewAccural_Code
            .Item(1, CStr(GetResourceString(334322))) = ""
            .Item(2, CStr(GetResourceString(334322))) = NewAccrualName
            .Item(1, CStr(GetResourceString(334354))) = Accrual_Code

            .Item(2, CStr(GetResourceString(334354))) = FoundHRs + NewAccrualName
        End With

        pnlDiags.Visible = True
        ' Moving the panel to the back of its parent's z-order changes its stacking against
        ' sibling controls.
        CType(GetDiagsPanel(Me), Control).SendToBack()
    End Sub

End Class
End Namespace
