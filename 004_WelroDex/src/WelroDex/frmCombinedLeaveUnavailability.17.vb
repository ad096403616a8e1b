' Handles availability edits, checks on the grid selection, and printing for the combined leave
' and unavailability screen. ExtUpdateAvailability is the callback an AvailabilityForm dialog
' calls with an entry. It either adds that entry or overwrites one in _availabilityList,
' optionally sends it to Sportal, then saves both lists and reloads the grids. ShowEditDialog
' opens that dialog with this form as the updater. The print handlers hide the ColChecked column
' while a grid prints, or capture the calendar into _printBitmap, which DrawPrintPage scales onto
' the page.
Imports System.Drawing.Printing
Imports C1.Win.C1FlexGrid
Imports ObsaTo.Core
Imports WelroDex.Cloud.Session
Imports WelroDex.AvailabilityUtilsv2_0
Imports Availability.Dialogs

Namespace WelroDex
Partial Public Class frmCombinedLeaveUnavailability
	Inherits System.Windows.Forms.Form
	Implements AvailabilityForm.AvailabilityUpdater

	''' <summary>
	''' ListItemTag picks the path. Nothing or a negative Integer adds a new entry. Any other value
	''' is cast to clsTag, whose ItemIndex and AvailabilityIndex locate the item to overwrite.
	''' </summary>
	Public Sub ExtUpdateAvailability(ByVal Detail As clAvailability.Entry, Optional ByVal ListItemTag As Object = Nothing) Implements AvailabilityForm.AvailabilityUpdater.ExtUpdateAvailability

		Dim NewList As New clAvailability
		Dim Found As Boolean
		Dim NewItem As AvailabilityListItem
		Dim Tag As clsTag
		Dim Converted As AvailabilityItem
		Dim NewEntry As clAvailability.Entry

		' Times are dropped so entries compare by day only; for example, 14:30 on a date becomes
		' midnight of that date.
		Detail.StartDate = Detail.StartDate.Date
		Detail.EndDate = Detail.EndDate.Date

		If ListItemTag Is Nothing OrElse (TypeOf ListItemTag Is Integer AndAlso ListItemTag < 0) Then

			'IMPORTANT: Copy to a new entry, so that we are working with a clean copy of the data.
			NewEntry = CType(_comodFiles.Avail.Add(_comodMain.Clone(Of clAvailability.Entry)(Detail)), clAvailability.Entry)

			If SportalUsingAvailability() Then
				NewList.Add(NewEntry)
				Send_AvailabilityToSportal(SiteCodeForSportal(), NewList, CStr(LookupString(23478)), DisableChangesToDataOnServer, App.RosterHelpers.CurrentStaff, False)
			End If

			Found = False
			' StaffCode is compared through CDbl here and stored through CLng below, so it has to
			' convert to a number. The entry goes into the first matching staff bucket only.
			For Index As Integer = 0 To _availabilityList.Items.Count - 1
				If _availabilityList.Items(Index).StaffId = CDbl(Detail.StaffCode) Then
					_availabilityList.Items(Index).Items.Add(ConvertFromEntry(Detail))
					Found = True
					Exit For
				End If
			Next

			' When no bucket exists for this staff member, a new one is created holding just this
			' entry.
			If Not Found Then
				NewItem = New AvailabilityListItem
				NewItem.StaffId = CLng(Detail.StaffCode)
				NewItem.Items.Add(ConvertFromEntry(Detail))
				_availabilityList.Items.Add(NewItem)
			End If
		Else
			Tag = CType(ListItemTag, clsTag)
			Converted = ConvertFromEntry(Detail)

			' The existing object is updated in place. Only Days, the two dates and IsFN change,
			' and the item keeps the indexes the tag points at.
			Dim Existing As AvailabilityItem = _availabilityList.Items(Tag.ItemIndex).Items(Tag.AvailabilityIndex)
			Existing.Days = Converted.Days
			Existing.EndDate = Converted.EndDate.Date
			Existing.StartDate = Converted.StartDate.Date
			Existing.IsFN = Converted.IsFN

			If SportalUsingAvailability() Then
				NewList.Add(_comodMain.Clone(Of clAvailability.Entry)(Detail))
				Send_AvailabilityToSportal(SiteCodeForSportal(), NewList, CStr(LookupString(23478)), DisableChangesToDataOnServer, App.RosterHelpers.CurrentStaff, False)
			End If

			NewEntry = _comodMain.Clone(Of clAvailability.Entry)(Detail)
		End If

		' Both lists are written before ReadLeaveAndAvailability runs. Filters are applied last,
		' after the grids are reloaded.
		_comodSerialise.WriteAvailabilityAPI2_0(Me, True, _availabilityList2, _availabilityList, True)
		_gridsReady = True
		ReadLeaveAndAvailability(True)
		ApplyFilters()

	End Sub

	Private Sub ShowEditDialog(ByVal sender As Object, ByVal e As EventArgs)

		Dim Updater As AvailabilityForm.AvailabilityUpdater = Me
		Dim Entry As clAvailability.Entry = Nothing
		' No existing entry is passed. The staff member comes from cmbStaff, and the dialog
		' reports back through ExtUpdateAvailability.
		Dim Editor As New AvailabilityForm(Updater, False, Nothing, CStr(cmbStaff.SelectedValue), "", Nothing, Entry)

		' The dialog may already be disposed after construction; in that case nothing is shown.
		If Editor.IsDisposed Then
			Exit Sub
		End If

		Editor.ShowDialog(Me)
		Editor.Dispose()

	End Sub

	Private Sub ValidateGridSelection(ByVal sender As Object, ByVal e As EventArgs)

		' Detail is shown only when exactly one row is checked. Zero checked rows and several
		' checked rows each get their own message.
		Dim CheckedCount As Integer = GridRowUtilities.GridRowHelper.FindRowsWithColumnFlag(grdAvailability, "ColChecked", True).Count

		If CheckedCount = 0 Then
			MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(LookupString(685490)), MsgBoxStyle.OkOnly, Nothing)
			Exit Sub
		ElseIf CheckedCount > 1 Then
			MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(LookupString(685618)), MsgBoxStyle.OkOnly, Nothing)
			Exit Sub
		End If

		ShowAvailabilityDetail()

	End Sub

	Private Sub UpdateEditButtonState(ByVal sender As Object, ByVal e As EventArgs)

		' The buttons are left unchanged while the department filter refreshes. Otherwise both are
		' enabled.
		If _deptFilterRefreshing Then
			Exit Sub
		End If

		btnAvailDelete.Enabled = True
		btnAvailEdit.Enabled = True

	End Sub

	Public Function GetCheckedRequestRows(ByVal WhichGrid As C1FlexGrid) As List(Of C1.Win.C1FlexGrid.Row)
		Dim CheckedRows As New List(Of C1.Win.C1FlexGrid.Row)

		' Row 0 is skipped as the header, and hidden rows are never returned even if checked. With
		' no exclude box ticked, every checked visible row is returned. With both ticked, none
		' are. With only UnAvailability ticked, rows whose ColLeaveApplicationID differs from
		' _excludedStatus are kept. With only LeaveBooking ticked, rows equal to it are kept.
		For RowIndex As Integer = 1 To WhichGrid.Rows.Count - 1
			If WhichGrid.Item(RowIndex, "ColChecked") AndAlso WhichGrid.Rows(RowIndex).Visible Then
				If chkExcludeUnAvailability.Checked OrElse chkExcludeLeaveBooking.Checked Then
					If chkExcludeLeaveBooking.Checked = False Then
						If WhichGrid.Item(RowIndex, "ColLeaveApplicationID") <> _excludedStatus Then
							CheckedRows.Add(WhichGrid.Rows(RowIndex))
						End If
					End If
					If chkExcludeUnAvailability.Checked = False Then
						If WhichGrid.Item(RowIndex, "ColLeaveApplicationID") = _excludedStatus Then
							CheckedRows.Add(WhichGrid.Rows(RowIndex))
						End If
					End If
				Else
					CheckedRows.Add(WhichGrid.Rows(RowIndex))
				End If
			End If
		Next

		Return CheckedRows

	End Function

	Private Sub chkExcludeUnAvailability_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)

		' At least one checked row is required before changes are submitted.
		If GridRowUtilities.GridRowHelper.FindRowsWithColumnFlag(grdAvailability, "ColChecked", True).Count = 0 Then
			MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Please 'Check' at least one un-availability request to enable this option", MsgBoxStyle.OkOnly, Nothing)
			Exit Sub
		End If

		SubmitAvailabilityChanges()

	End Sub

	Private Sub PrintRequestGrid(ByVal sender As Object, ByVal e As EventArgs)
		Dim WhichGrid As C1FlexGrid

		WhichGrid = grdRequests
		' Tab index 1 prints the confirmed/declined grid; any other tab prints grdRequests.
		If tcRequests.SelectedIndex = 1 Then
			WhichGrid = grdConfirmedDeclinedRequests
		End If

		' The checkbox column is hidden only for the synchronous Print call and shown again
		' afterwards.
		WhichGrid.Cols("ColChecked").Visible = False
		Call New clGridPrint(WhichGrid, App.RosterHelpers.DefaultSiteName & CStr(LookupString(685884)), CStr(LookupString(685938)), False, True, Nothing, _comodFiles.Colours.Standard.AlternateRowBackColour, 1, Integer.MaxValue, True, 0).Print()
		WhichGrid.Cols("ColChecked").Visible = True

	End Sub

	Private Sub grdAvailability_BeforePrint(ByVal sender As Object, ByVal e As EventArgs)
		Dim WhichGrid As C1FlexGrid

		' This works the same way as PrintRequestGrid, but outside tab 1 it prints grdAvailability
		' with a fixed file name and title.
		If tcRequests.SelectedIndex = 1 Then
			WhichGrid = grdConfirmedDeclinedRequests
		Else
			WhichGrid = grdAvailability
		End If

		WhichGrid.Cols("ColChecked").Visible = False
		Call New clGridPrint(WhichGrid, App.RosterHelpers.DefaultSiteName & "PrintDoc_22-8-2.xml", "Print Off - Leave Requests and Availability", True, True, Nothing, _comodFiles.Colours.Standard.AlternateRowBackColour, 1, Integer.MaxValue, True, 0).Print()
		WhichGrid.Cols("ColChecked").Visible = True

	End Sub

	Private Sub DrawPrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)

		' The captured bitmap is scaled into the margins. HasMorePages is never set, so the output
		' is one page.
		e.Graphics.DrawImage(_printBitmap, e.MarginBounds)

	End Sub

	Private Sub PrintStuff_Click(ByVal sender As Object, ByVal e As EventArgs)
		Dim Restore As FormWindowState
		Dim screenSize As Rectangle
		Dim RptDocument As PrintDocument

		' Maximising first, with DoEvents letting the layout update, makes the calendar draw at
		' full size. The saved state is restored at the end.
		Restore = Me.WindowState
		Me.WindowState = FormWindowState.Maximized
		Application.DoEvents()

		screenSize = New Rectangle(New Point(0, 0), _calMain.Size)
		' During a capture, the calendar's parent is drawn instead, at the parent's size.
		If Not AppSettings.ControlHelpers.CaptureInProgress Then
			screenSize = New Rectangle(New Point(0, 0), _calMain.Size)
		Else
			screenSize = New Rectangle(New Point(0, 0), _calMain.Parent.Size)
		End If

		' The previous bitmap is released before replacement. The new one is kept in the field
		' because DrawPrintPage reads it when the preview renders.
		If _printBitmap IsNot Nothing Then
			_printBitmap.Dispose()
		End If
		_printBitmap = New Bitmap(screenSize.Size.Width, screenSize.Size.Height)
		If AppSettings.ControlHelpers.CaptureInProgress Then
			_calMain.Parent.DrawToBitmap(_printBitmap, screenSize)
		Else
			_calMain.DrawToBitmap(_printBitmap, screenSize)
		End If

		' The preview dialog drives PrintPage. The document and dialog are disposed once the
		' preview closes.
		RptDocument = New PrintDocument
		RptDocument.DefaultPageSettings.Landscape = True
		AddHandler RptDocument.PrintPage, AddressOf DrawPrintPage

		Dim PrintPreview As New GoodPrintPreviewDialog
		PrintPreview.WindowState = FormWindowState.Maximized
		PrintPreview.Document = RptDocument
		PrintPreview.ShowDialog()
		PrintPreview.Dispose()
		RptDocument.Dispose()

		Me.WindowState = Restore
	End Sub
End Class
End Namespace
