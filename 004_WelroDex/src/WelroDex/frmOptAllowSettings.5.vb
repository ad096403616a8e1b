' Handles the optional allowance settings form: saving grid edits through a popup into a per-user
' blob, hiding or showing grid rows, asking about unsaved changes on close, and reloading after an
' import. OnDoneClick reads the stored inputs first and then writes them back under the key that
' read returned.
Imports ObsaTo

Namespace WelroDex
Partial Public Class frmOptAllowSettings
    Inherits System.Windows.Forms.Form

    Private Sub OnDoneClick(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Grid values are applied to the result of BridatoAPIClone, not to retOptAllowances
        ' itself.
        Dim tallowances As ObsaTo.Core.APIIDList(Of ObsaTo.Core.OptAllowance) = _comodMain.BridatoAPIClone(Of ObsaTo.Core.APIIDList(Of ObsaTo.Core.OptAllowance))(Me.retOptAllowances)

        SetOptionalAllowancesFromGrid(tallowances)

        Dim sJSON As String = ""
        Dim sKey As String = ""
        ' ReadBlob fills sJSON and sKey, and sKey is handed back to WriteBlob below.
        SportalRestAPI.restAPIBlob.ReadBlob(Cloud.Session.modSession.Username, SportalRestAPI.restAPIBlob.cBlobStore.eBlobKeyType.By_UserRef, StringResources2.StringTable.GetMessageText(704580), sJSON, sKey)

        Dim allowances As List(Of ObsaTo.Core.OptAllowance) = AllowanceHelpers.AllowanceUtils.CloneAllAllowances(tallowances)

        Dim allowanceInputs As List(Of ObsaTo.Core.OptAllowance.Input) = Nothing
        ' If nothing is stored, allowanceInputs stays Nothing when it is passed to the popup and
        ' the merge.
        If sJSON <> "" Then
            allowanceInputs = ObsaTo.Core.JSONDeserialise(sJSON, GetType(List(Of ObsaTo.Core.OptAllowance.Input)))
        End If

        Dim f As New frmOptAllowancePopup(allowances, allowanceInputs, True)

        ' If the popup is cancelled, nothing is merged or written.
        If f.ShowDialog <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If

        ' The merge changes allowanceInputs in place, and that list is what gets serialised.
        AllowanceHelpers.AllowanceUtils.MergeGroupedInputs(allowanceInputs, f.ReturnAllowances, allowances)

        Dim sBlob As String = ObsaTo.Core.JSONSerialise(allowanceInputs, New String() {})

        SportalRestAPI.restAPIBlob.WriteBlob(Cloud.Session.modSession.Username, SportalRestAPI.restAPIBlob.cBlobStore.eBlobKeyType.By_UserRef, StringResources2.StringTable.GetMessageText(704580), sBlob, True, 0, sKey)

    End Sub

    Private Sub UpdateGridRowSelection(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim rCount As Integer = Me.grdAllowAvail.Rows.Count - 1

        ' The loop starts at 1, so row 0 is skipped. With five rows, rows 1 to 4 are checked.
        For i As Integer = 1 To rCount
            ' Only rows whose flag column is false follow the checkbox. All other rows stay
            ' visible.
            If Not Me.grdAllowAvail(i, StringResources2.StringTable.GetMessageText(254836)) Then
                Me.grdAllowAvail.Rows(i).Visible = Me.chkShowDisabled.Checked
            End If
        Next

    End Sub

    Private Sub ConfirmFormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)

        ' The prompt appears only when there are changes and the form was not opened from the role
        ' screen. Answering Yes reuses the OK handler.
        If Me.HasChanges And Me.fromroleScreen = False Then
            If MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringResources2.StringTable.GetMessageText(704638), MsgBoxStyle.YesNo, Nothing) = Windows.Forms.DialogResult.Yes Then
                OkButton_Click(sender, e)
            End If
        End If

    End Sub

#Region "New Import"
    Private Sub ShowImportOrLoad(sender As System.Object, e As System.EventArgs)
        Dim b As New frmNewLookImportOptAllow
        ' LoadInfo runs only when the import dialog returns Yes.
        If b.ShowDialog(Me) = Windows.Forms.DialogResult.Yes Then
            Call LoadInfo()
        End If
    End Sub

#End Region

End Class
End Namespace
