' Handlers for the accruals report form. The OK and reset handlers both call SetFlexGroups with an
' empty string, then differ in how they treat the action column and the show-transactions
' checkbox. A tab validator stops the first tab when no site is selected. Date handlers drive the
' as-at picker.
Imports BridaTo_Cloud_Managers
Imports BridaTo_Cloud_Managers.clsGroups
Imports System.Data.SqlClient
Imports Renci.SshNet
Imports System.ServiceModel
Imports MemCompressor

Namespace WelroDex
Partial Public Class frmRGAccruals
    Inherits WelroDex.frmRGBaseReport

    Public Sub ClearZeroValues()
    End Sub

    ''' <summary>
    ''' Enables the transactions checkbox but leaves its checked state as the user set it.
    ''' </summary>
    Private Sub OnOkClicked(sender As Object, e As EventArgs)
        SetFlexGroups(_ReportGroup, "")
        ClearColumnProperties(GridActions.ColAction)
        chkShowTransactions.Enabled = True
    End Sub

    Private Sub ResetAccrualSelections(sender As Object, e As EventArgs)
        SetFlexGroups(_ReportGroup, "")
        GridActions.ColAction.Clear()
        ' Unchecking before disabling means the box can never be left disabled but still checked.
        chkShowTransactions.Checked = False
        chkShowTransactions.Enabled = False
    End Sub

    Public Overrides Function ValidTabInfo(ByVal TabIndex As Integer) As Boolean
        ValidTabInfo = True
        Select Case TabIndex
            Case 0
                ' Tab 0 passes only when _siteListSelection(False) returns nonzero; tab 1 and any
                ' other index pass.
                If _siteListSelection(False) = 0 Then
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, Reports_Initials.MSG0012, MsgBoxStyle.Exclamation, Report_Name)
                    ValidTabInfo = False
                End If
            Case 1
                ValidTabInfo = True
        End Select
    End Function

#Region " Date Selection Event Handlers"

    Private Sub SetAsAtToNow(ByVal sender As Object, ByVal e As System.EventArgs)

        dtAsAt.Value = Now()

    End Sub

    Private Sub UpdateAsAtEnabled(sender As Object, e As EventArgs) Handles chkShowAsAtLastTimeSheet.CheckedChanged

        ' The manual as-at date is locked while the last-timesheet option is checked.
        dtAsAt.Enabled = Not chkShowAsAtLastTimeSheet.Checked

    End Sub
#End Region

End Class
End Namespace
