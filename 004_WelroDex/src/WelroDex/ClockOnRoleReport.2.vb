' Fits the form to the screen on load and starts a timer, then reruns the report through
' RefreshInfo inside a modal progress dialog whenever refresh is clicked with a valid date range.
' SiteInfo finds a site by name.
Namespace WelroDex
Partial Public Class ClockOnRoleReport
    Inherits System.Windows.Forms.Form

    Friend WithEvents chkBookedLeave As System.Windows.Forms.CheckBox
    Friend WithEvents cmbStaffList As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents chkDepts As System.Windows.Forms.CheckBox
    Friend WithEvents butToXL As System.Windows.Forms.Button
    Friend WithEvents chkCombineRoleandDept As System.Windows.Forms.CheckBox
    Friend WithEvents tmrLoad As System.Windows.Forms.Timer

    Private Sub OnFormLoad(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' This is a shared setting, so it turns off the cross-thread check for every control in
        ' the application.
        Control.CheckForIllegalCrossThreadCalls = False
        Me.MaximizedBounds = Screen.GetWorkingArea(Me)

        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)

        tmrLoad.Enabled = True

    End Sub


    Private Sub RunReportWithProgress(ByVal sender As Object, ByVal e As System.EventArgs) Handles butRefresh.Click

        SetupGrid()

        ' Equal dates pass, so a single-day range is accepted.
        If dtpEndDate.Value >= dtpStartDate.Value Then

            Dim oThread As New ProgressDlg("Updating data for - " & Me.Text, AddressOf RefreshInfo, False)
            Helpers2.SkinModule.SkinFormAndFitScreen(oThread, True)
            oThread.ShowDialog()
        Else

            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "From date is later than end date", MsgBoxStyle.OkOnly, Nothing)

        End If


    End Sub

    Function SiteInfo(ByVal Sitename As String) As clAccess.Site

        ' Starting at -1 keeps z as the zero-based index of the current site, so a match on the
        ' third site gives 2.
        Dim z As Integer = -1
        Dim bFound As Boolean = False
        For Each oSite In _comodFiles.Access.Sites

            z += 1

            If oSite.Name = Sitename Then

                bFound = True
                Exit For

            End If

        Next

        ' Without a match, z would point at the last site, and an empty list leaves it at -1, so
        ' both cases return Nothing.
        If bFound Then
            SiteInfo = _comodFiles.Access.Sites(z)
        Else
            SiteInfo = Nothing
        End If

    End Function


End Class
End Namespace
