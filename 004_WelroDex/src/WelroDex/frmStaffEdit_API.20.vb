' Handles part of the staff edit form: checking the override email when its option is ticked,
' saving and opening documents listed for the staff member, and refreshing the service item list
' from Reckon payroll. Double-clicking the list or clicking the view button calls ExportDocument.
' It builds each target path with GetDocumentSavePath, downloads the document through _comodMain
' using the form's _siteKey and that site's Flare id from mOrig, and then opens the file.
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class frmStaffEdit_API
	Inherits System.Windows.Forms.Form

#Region " Email Notifications... "

	Private Sub chkOverrideEmailSet_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
		' Validation runs only when the box is ticked and the field has text. On failure the
		' message is shown and focus returns to the field so it can be corrected.
		If (chkOverrideEmailSet.Checked) Then
			If (OverrideEmailTextBox.Text <> "") Then
				If (ValidateOnboardingValue(OverrideEmailTextBox.Text) = False) Then
					MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Override Email field can't be empty.", MsgBoxStyle.Critical, StringTable.StringTable.GetMessageText(424738))
					OverrideEmailTextBox.Focus()
				End If
			End If
		End If
	End Sub

#End Region

	Private Sub chkHideOnTimesheet_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkHideOnTimesheet.CheckedChanged

	End Sub

#Region " Documents "

	Private Sub lvwDocuments_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwDocuments.DoubleClick
		ExportDocument()
	End Sub

	Private Sub ExportDocument()
		Dim aCount As Integer
		Dim aDetails As ObsaTo.Core.FlareDocumentDetails
		Dim aPath As String
		Dim aMsg As String
		Dim aHasContent As Boolean
		Dim aContentType As String
		Dim aSelDetails As ObsaTo.Core.FlareDocumentDetails
		Dim aSaveTo As String
		Dim aMsgSaveFail As String
		Dim aOK As Boolean
		Dim aSaveContentType As String
		Dim aDialog As New FolderBrowserDialog

		aDialog.SelectedPath = My.Computer.FileSystem.SpecialDirectories.Desktop

		' Checked documents are saved to a chosen folder; with none checked, the one selected document
		' is saved to the desktop. Each saved document is then opened.
		If (lvwDocuments.CheckedItems.Count > 0) Then
			If (aDialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK) Then
				' A bad file name or a failed download skips only that document, so the other
				' checked documents are still saved and opened.
				For aCount = 0 To lvwDocuments.CheckedItems.Count - 1
					aDetails = CType(lvwDocuments.CheckedItems(aCount).Tag, ObsaTo.Core.FlareDocumentDetails)
					aPath = GetDocumentSavePath(aDialog.SelectedPath, aDetails.fileName)
					If (aPath Is Nothing) Then
						MessageDialogs.MessageBoxCompat.ShowMessage(Me, "The document file name is not valid.", MsgBoxStyle.OkOnly, Nothing)
						Continue For
					End If
					' These are reset for each document so that one document's failure message or
					' content type is not carried into the next call.
					aMsg = ""
					aHasContent = False
					aContentType = ""

					' The call returns True on success; on failure the message it fills in is
					' shown. Success opens the saved file in its default application.
					If (_comodMain.BridaToAPIv2_0.DownloadFlareDocument(
						_comodMain.UseFlareSandbox, _siteKey, mOrig.SiteInfo(_siteKey).FlareId,
						aDetails.documentId, aPath, aHasContent, aContentType, aMsg)) Then
						Process.Start(aPath)
					Else
						MessageDialogs.MessageBoxCompat.ShowMessage(Me, aMsg, MsgBoxStyle.OkOnly, Nothing)
					End If
				Next
			End If
		ElseIf (lvwDocuments.SelectedItems.Count = 1) Then
			aSelDetails = CType(lvwDocuments.SelectedItems(0).Tag, ObsaTo.Core.FlareDocumentDetails)
			aSaveTo = GetDocumentSavePath(aDialog.SelectedPath, aSelDetails.fileName)
			' The single-selection path has no other document to fall back on, so it stops here.
			If (aSaveTo Is Nothing) Then
				MessageDialogs.MessageBoxCompat.ShowMessage(Me, "The document file name is not valid.", MsgBoxStyle.OkOnly, Nothing)
				Exit Sub
			End If
			aMsgSaveFail = ""
			aOK = False
			aSaveContentType = ""

			If (_comodMain.BridaToAPIv2_0.DownloadFlareDocument(
				_comodMain.UseFlareSandbox, _siteKey, mOrig.SiteInfo(_siteKey).FlareId,
				aSelDetails.documentId, aSaveTo, aOK, aSaveContentType, aMsgSaveFail)) Then
				Process.Start(aSaveTo)
			Else
				MessageDialogs.MessageBoxCompat.ShowMessage(Me, aMsgSaveFail, MsgBoxStyle.OkOnly, Nothing)
			End If
		End If
	End Sub

	''' <summary>
	''' Returns the path to save to, or Nothing if the name is unusable. GetFileName keeps only the
	''' last segment, so "..\..\a.pdf" becomes "a.pdf" inside aFolder.
	''' </summary>
	Private Shared Function GetDocumentSavePath(ByVal aFolder As String, ByVal aFileName As String) As String
		Dim aName As String = IO.Path.GetFileName(aFileName)
		If (String.IsNullOrEmpty(aName) OrElse aName = "." OrElse aName = "..") Then
			Return Nothing
		End If

		Dim aPath As String = IO.Path.Combine(aFolder, aName)
		Dim aFullDir As String = IO.Path.GetDirectoryName(IO.Path.GetFullPath(aPath))
		Dim aFullBase As String = IO.Path.GetFullPath(aFolder)
		Dim aSeps As Char() = {IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar}
		' The resolved parent folder must equal aFolder, compared without case and without
		' trailing separators. For example, "C:\Docs\" and "C:\Docs" both match "C:\Docs\a.pdf".
		If (aFullDir Is Nothing OrElse Not String.Equals(aFullDir.TrimEnd(aSeps), aFullBase.TrimEnd(aSeps), StringComparison.OrdinalIgnoreCase)) Then
			Return Nothing
		End If

		Return aPath
	End Function

	Private Sub btnViewDocument_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		ExportDocument()
	End Sub

	Private Sub chkSelectDeselectAllDocuments_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
		Dim aInd As Integer

		For aInd = 0 To lvwDocuments.Items.Count - 1
			' Every row follows this box, so checking it makes ExportDocument use the folder path
			' for all documents.
			lvwDocuments.Items(aInd).Checked = chkSelectDeselectAllDocuments.Checked
		Next
	End Sub

#End Region

	Private Sub RefreshServiceItems(ByVal sender As Object, ByVal e As System.EventArgs)
		Dim aList As List(Of String)
		Dim aPrevious As String
		Dim aInd As Integer

		' Runs only for the two hosted Reckon payroll formats; any other format leaves the list
		' unchanged.
		If (_comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.RECKON_HOSTED) OrElse (_comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE) Then
			aList = New List(Of String)

			' If the fetch fails, the method returns before the combo is cleared, so the current
			' items stay in place.
			If (Payroll.Integration.ReckonApiBridge.FetchItemServiceNames(Me, _comodFiles.GlobalSettings.MYOB, msSiteName, aList) = False) Then
				Exit Sub
			End If

			aPrevious = ""
			' The current text is stored before the list is cleared so it can be restored
			' afterwards.
			If (cboServiceItems.Text <> "") Then
				aPrevious = _comodMain.Clone(Of String)(cboServiceItems.Text)
			End If

			cboServiceItems.Items.Clear()
			For aInd = 0 To aList.Count - 1
				' Duplicate names from the service are added only once.
				If (cboServiceItems.Items.Contains(aList(aInd)) = False) Then
					cboServiceItems.Items.Add(aList(aInd))
				End If
			Next

			Try
				If (aPrevious <> "") Then
					cboServiceItems.Text = aPrevious
				Else
					If (cboServiceItems.Items.Count > 0) Then
						cboServiceItems.SelectedIndex = 0
					End If
				End If
			Catch ex As Exception
				' If restoring the previous text throws, the first item is selected instead, as
				' happens when there was no previous text.
				If (cboServiceItems.Items.Count > 0) Then
					cboServiceItems.SelectedIndex = 0
				End If
			End Try
		End If
	End Sub

End Class
End Namespace
