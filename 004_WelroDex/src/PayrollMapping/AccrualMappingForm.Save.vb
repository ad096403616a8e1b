Imports WelroDex

Namespace PayrollMapping
Partial Friend Class AccrualMappingForm

    ''' <summary>
    ''' Stores the layouts as edited on this form (_fileMappings) and writes them to the server.
    ''' </summary>
    Private Sub SaveAccrualMappings()
        _comodFiles.GlobalSettings.ListOF_CustomAccrualImportLayout = _fileMappings
        SaveAccrualImportLayout()
    End Sub

    ''' <summary>Loads the pay groups of the batch; "" loads the site's own.</summary>
    Private Shared Sub LoadPayGroups(ByVal PayGroupBatch As String)
        _comodSerialise.CentralisedReadPayGroups(PayGroupBatch)
    End Sub

End Class
End Namespace
