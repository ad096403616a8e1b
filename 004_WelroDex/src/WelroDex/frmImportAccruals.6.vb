' Lets the user pick the accrual file to import through an open-file dialog. The dialog's
' file-type filter is built from the selected data format, a mapping profile looked up for the pay
' group batch, and whether the payroll format is ASCENDER. Only the chosen path is stored; nothing
' is read or imported here.
Imports WelroDex._comodFiles
Imports WelroDex.modEnums
Imports WelroDex.clsGenericAccrImport
Imports Helpers

Namespace WelroDex
Partial Public Class frmImportAccruals
    Inherits Form

#Region "File to Import"
    Private Sub BrowseImportFile(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFileToImportBrowse.Click
        Dim ofdFileToImport As New OpenFileDialog
        Dim sFilter As String
        Dim oPayFmt As clsGenericAccrImport.clsFileMapping
        Dim sPGBatchID As String
        Dim iPGBCount As Integer
        Dim i As Integer
        Dim fPayFormat As enmPayrollFormat
        Dim fSiteFormat As enmPayrollFormat
        Dim sProfile As String

        sFilter = StringResources2.StringTable.GetMessageText(333414)
        sProfile = ""
        oPayFmt = Nothing
        sPGBatchID = ""

        ' Batches are tried in order, stopping at the first one whose lookup returns a mapping.
        ' Only the batch ID changes between iterations.
        If MultiSiteImport Then
            iPGBCount = _multiSiteImports.Count - 1

            For i = 0 To iPGBCount
                sPGBatchID = _multiSiteImports.Values(i).PayGroupBatchID
                fPayFormat = CType(CInt(cboDataFormat.SelectedValue), enmPayrollFormat)

                ' Formats above 1000 are reduced by integer division before the lookup, so 3002
                ' becomes 3. Lower values skip the lookup entirely.
                If fPayFormat > 1000 Then
                    fPayFormat = CType(CInt(fPayFormat) \ 1000, enmPayrollFormat)

                    oPayFmt = Helpers.ImportHelpers.LookupAccrualMapping(fPayFormat, sPGBatchID)

                    If oPayFmt IsNot Nothing Then Exit For
                End If
            Next
        ElseIf _garviDexSettings.PayrollFormat <> enmPayrollFormat.ASCENDER Then
            sPGBatchID = GarviDex.Sites(miSiteIndex).PayGroupBatch
            fSiteFormat = CType(CInt(cboDataFormat.SelectedValue), enmPayrollFormat)

            If fSiteFormat > 1000 Then
                fSiteFormat = CType(CInt(fSiteFormat) \ 1000, enmPayrollFormat)

                oPayFmt = Helpers.ImportHelpers.LookupAccrualMapping(fSiteFormat, sPGBatchID)
            End If
        End If

        ' A found mapping supplies a profile name for the filter below and extends the default
        ' filter text.
        If oPayFmt IsNot Nothing Then
            sProfile = oPayFmt.ProfileName
            sFilter = sFilter & StringResources2.StringTable.GetMessageText(333478)
        End If

        ' ASCENDER replaces the filter outright, discarding any text added from a mapping.
        If _garviDexSettings.PayrollFormat = enmPayrollFormat.ASCENDER Then
            sFilter = CStr(GetResourceString(333510))
        End If

        If cboDataFormat.SelectedIndex >= 0 Then
            If _garviDexSettings.PayrollFormat = enmPayrollFormat.ASCENDER Then
                ofdFileToImport.Filter = sFilter
            ElseIf sProfile = "" Then
                ' With no profile, the filter is built from the combo item's display text plus a
                ' lower-cased copy of it.
                ofdFileToImport.Filter = CStr(cboDataFormat.GetItemText(cboDataFormat.SelectedItem) & GetResourceString(333564) & cboDataFormat.GetItemText(cboDataFormat.SelectedItem).ToLower())
            Else
                ofdFileToImport.Filter = sProfile & GetResourceString(333542)
            End If
        Else
            ofdFileToImport.Filter = sFilter
        End If

        ' Cancelling leaves the existing path in the textbox unchanged.
        If ofdFileToImport.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub

        Me.txtFileToImport.Text = ofdFileToImport.FileName
    End Sub
#End Region

End Class
End Namespace
