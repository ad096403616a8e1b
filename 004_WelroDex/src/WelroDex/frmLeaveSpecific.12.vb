' Handlers on the leave form reload data when inputs change and supply red-family cell styles for
' the payroll data grid. The notes checkbox and processing date only reload once bLoaded is set.
' The style helpers look up a style named from a prefix and the grid section, and add one with a
' fixed back colour when the lookup gives Nothing.
Imports C1.Win.C1FlexGrid
Imports System.Drawing.Printing
Imports System.Data.SqlClient
Namespace WelroDex
Partial Public Class frmLeaveSpecific
    Inherits System.Windows.Forms.Form

    Private Sub chkShowKeyInNotes_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowKeyInNotes.CheckedChanged
        ' The guard skips reloads while the form is still loading; the grid is rebuilt before
        ' getData and SetNotes run.
        If bLoaded Then
            SetupGrid()
            getData()
            SetNotes()
        End If
    End Sub

    Private Function GenX1Style(ByVal Section As GridPanelEnum) As CellStyle

        Dim X1Style As CellStyle
        ' The key joins prefix, section name and "Style", so each grid section gets its own X1
        ' style.
        X1Style = flxPayrollData.Styles("X1" & Section.ToString & "Style")
        If X1Style Is Nothing Then

            X1Style = flxPayrollData.Styles.Add("X1" & Section.ToString & "Style")
            X1Style.Name = "X1"
            X1Style.BackColor = Color.Red

        End If
        Return X1Style

    End Function

    Private Function GenX4Style(ByVal Section As GridPanelEnum) As CellStyle

        Dim xStyle As CellStyle
        xStyle = flxPayrollData.Styles("X4" & Section.ToString & "Style")
        If xStyle Is Nothing Then

            xStyle = flxPayrollData.Styles.Add("X4" & Section.ToString & "Style")
            xStyle.Name = "X4"
            xStyle.BackColor = Color.OrangeRed

        End If
        Return xStyle

    End Function

#Region " Payroll Data Combos "

    Private Sub dtpPayrollDataHK_Table_DateTimeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpPayrollDataHK_Table.TextChanged
        ' Unlike the processing date handler, this has no bLoaded guard and reloads on any text
        ' change.
        getData_PayrollCheck(Nothing)
    End Sub

#End Region

    Private Sub dtpProcessing_PayrollCheck_DateTimeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpProcessing_PayrollCheck.TextChanged
        If bLoaded = False Then Exit Sub

        getData_PayrollCheck(Nothing)

    End Sub

End Class
End Namespace
