Imports WelroDex
Imports WelroDex.clsGenericAccrImport

Namespace PayrollMapping
Partial Friend Class AccrualMappingForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuild both batch lists when the unset-batches option changes, so the source and target
    ''' choices follow the same filter.
    ''' </summary>
    Private Sub ResetMappingState(sender As System.Object, e As System.EventArgs) Handles chkUnsetBatches.CheckedChanged
        PopulateBatchComboBox()
        PopulateCopyToBatches()
    End Sub

    Private Sub OnCopyMappingClick(sender As System.Object, e As System.EventArgs)
        'copy the mapping into another batch
        Dim CopyFromBatch As String
        Dim PayGroupBatch As String
        Dim msg As String
        Dim newbatch As clsFileMapping

        ' Both names come from the combo text, so a typed batch name is used as it stands.
        CopyFromBatch = cmbBatches.Text
        PayGroupBatch = cmbCopyTo.Text

        msg = StringTable.StringTable.GetMessageText(316988) & CopyFromBatch & StringTable.StringTable.GetMessageText(63582) & PayGroupBatch & StringTable.StringTable.GetMessageText(12150)
        msg &= StringTable.StringTable.GetMessageText(317056)

        If MessageDialogs.MessageBoxCompat.ShowMessage(Me, msg, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, StringTable.StringTable.GetMessageText(316778)) = DialogResult.Yes Then
            'first, copy the mapping
            newbatch = _comodMain.Clone(Of clsFileMapping)(Helpers.ImportHelpers.LookupAccrualMapping(cmbPayrollFormat.SelectedValue, CopyFromBatch))
            ' Point the copy at the target batch before it is added.
            newbatch.PayGroupBatch = PayGroupBatch
            ' Walk backwards so RemoveAt does not shift entries still to be checked. Exit For
            ' stops at the last matching entry, so at most one mapping is removed for this batch
            ' and format.
            For x As Integer = _fileMappings.Count - 1 To 0 Step -1
                If _fileMappings(x).PayGroupBatch = PayGroupBatch Then
                    ' The match uses the format's display text, its name, which is what ProfileName holds.
                    If _fileMappings(x).ProfileName = cmbPayrollFormat.Text Then
                        'remove the entry for that payroll file schema and batch
                        _fileMappings.RemoveAt(x)
                        Exit For
                    End If
                End If
            Next
            'add the new entry
            _fileMappings.Add(newbatch)
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(317108), MsgBoxStyle.OkOnly, Nothing)
        Else
            Exit Sub 'do nothing if the user breaks out
        End If
    End Sub

End Class
End Namespace
