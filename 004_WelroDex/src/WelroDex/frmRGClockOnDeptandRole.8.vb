' Validates one tab of the report form at a time, checking the site selection, the date period or
' the report type depending on the tab index. Each failed check adds a message to a list, the
' messages are joined into one exclamation dialog, and the result is true only when the list is
' empty. Two event handlers pass straight through to staff and period loading.
Namespace WelroDex
Partial Public Class frmRGClockOnDeptandRole
    Inherits WelroDex.frmRGBaseReport

#Region "Class Variables"
#End Region

    Public Overrides Function ValidTabInfo(ByVal TabIndex As Integer) As Boolean
        Dim bresult As Boolean = True
        Dim alErrors As New List(Of String)
        Select Case TabIndex
            Case 0 'siterow
                ' A count of zero from SRSites fails the site tab.
                If (SRSites(False) = 0) Then
                    alErrors.Add(StringTable.StringTable.GetMessageText(549002))
                    bresult = False
                End If
            Case 1
                ' Equal start and end dates pass; only a start later than the end fails.
                bresult = (SrPeriodSel.dtpStart.Value <= SrPeriodSel.dtpEnd.Value)
                If (bresult = False) Then
                    alErrors.Add(StringTable.StringTable.GetMessageText(549072))
                    bresult = False
                End If
            Case 2
                bresult = (rdClockTimes.Checked Or rdRoster.Checked Or rdPaidSplits.Checked)
                If (bresult = False) Then
                    alErrors.Add(StringTable.StringTable.GetMessageText(554844))
                    bresult = False
                End If
        End Select

        ' Recomputed from the error list, so tab indexes other than 0 to 2 return True and show no
        ' dialog.
        bresult = (alErrors.Count = 0)
        Dim ErrMessage As String = ""
        For Each sError As String In alErrors
            ' The text for message 30732 follows every error, including the last.
            ErrMessage = ErrMessage & sError & StringTable.StringTable.GetMessageText(30732)
        Next

        If (ErrMessage <> "") Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, ErrMessage, MsgBoxStyle.Exclamation, Nothing)
        End If
        Return bresult
    End Function

#Region "Control Events"

    Private Sub HandleLoadStaff(ByVal sender As Object, ByVal e As EventArgs)
        LoadStaff()
    End Sub

    Private Sub HandleLoadPeriods(ByVal sender As Object, ByVal e As EventArgs)
        LoadPeriods()
    End Sub

#End Region

End Class
End Namespace
