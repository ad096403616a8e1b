' Manages the availability request grid on this form: reloading the list, ticking every request
' row, filtering rows by the search text, and confirming or declining requests. Filtering runs
' only when the site uses the portal and availability is enabled. Group node rows are matched on
' their first column, and request rows on one named column. Confirm and decline both go through
' UpdateSportalSelected with a different status text, under a wait cursor.
Namespace WelroDex
Partial Public Class frmAvailability
    Inherits System.Windows.Forms.Form
    Implements Availability.Dialogs.AvailabilityForm.ILeaveView

    Private Sub ReloadSportalList(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LoadSportalList()
    End Sub

    Private Sub SetAllRowsChecked(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Row 0 is skipped. Node rows are left untouched, so only request rows take the select-all
        ' checkbox state.
        For I As Integer = 1 To grdRequests.Rows.Count - 1
            If Not grdRequests.Rows(I).IsNode Then
                grdRequests(I, CStr(LookupResource(750984))) = chkselall.Checked
            End If
        Next
    End Sub

    Sub FilterSportalGrid()
        If Not modSportal.SiteUsingPortal(modSportal.SiteCodeForSportal) Then Return
        If modSportal.SportalSiteRec.AvailabilityEnabled <> "True" Then Return
        Dim FilterString As String = txtExecSearch.Text

        ' Quotes, asterisks and two resource strings are removed, then the text is uppercased so
        ' matching is a case-insensitive substring test.
        FilterString = FilterString.Replace("'", "")
        FilterString = FilterString.Replace("*", "")
        FilterString = FilterString.Replace(CStr(LookupResource(30296)), "")
        FilterString = FilterString.Replace(CStr(LookupResource(30314)), "")
        FilterString = FilterString.ToUpper

        ' BeginUpdate and EndUpdate bracket the loop so the grid repaints once instead of per row.
        grdRequests.BeginUpdate()
        For I As Integer = 1 To grdRequests.Rows.Count - 1
            grdRequests.Rows(I).Visible = True
            If grdRequests.Rows(I).IsNode Then
                ' An empty filter keeps every node visible.
                If grdRequests.Rows(I)(0).ToString.ToUpper.Contains(FilterString) Or FilterString = "" Then
                    grdRequests.Rows(I).Visible = True
                Else
                    grdRequests.Rows(I).Visible = False
                End If
            Else
                If FilterString = "" Then
                    grdRequests.Rows(I).Visible = True
                Else
                    ' For example, the filter "ab" becomes "AB" and shows a request whose cell
                    ' reads "cab".
                    grdRequests.Rows(I).Visible = grdRequests(I, StringResources2.StringTable.GetMessageText(272256)).ToString.ToUpper.Contains(FilterString)
                End If
            End If
        Next
        grdRequests.EndUpdate()
    End Sub

#Region "Menu Option"

    Sub PerformConfirmAvail()
        UpdateSportalSelected(StringResources2.StringTable.GetMessageText(23478))
    End Sub

    Sub PerformDeclineAvail()
        UpdateSportalSelected(CStr(LookupResource(23586)))
    End Sub

    Private Sub butconfirm_Click(sender As Object, e As EventArgs) Handles butconfirm.Click
        Using dc As New DelayCursor(Me)
            ' Redraw is off during the confirm so row updates don't repaint one by one.
            grdRequests.Redraw = False
            PerformConfirmAvail()
            grdRequests.Redraw = True
        End Using

    End Sub

    Private Sub OnDeclineClick(sender As Object, e As EventArgs) Handles butDecline.Click
        grdRequests.Redraw = False
        grdRequests.Redraw = True
        ' The decline runs under the wait cursor, which is restored when the Using block exits.
        Using dc As New DelayCursor(Me)
            PerformDeclineAvail()
        End Using
    End Sub

#End Region

End Class
End Namespace
