' Builds and outputs printable timesheet reports for the current user's weeks or fortnights.
' LoadTimesheets fills WeeksList with one entry per timesheet start date and stores that date in
' each item's Tag. The preview, print and export handlers all need a selected week, then call
' BuildPrintData to fill _printData. For preview and print, _isDisposing holds the user's answer
' to the wide-report question and is read by OnPrintPage, which also flips _isEvenPage between
' pages. AddRowCells, GetPeriodMinutes and FormatMinutes turn a list of periods into table cells.
Imports System.Drawing.Printing
Imports WelroDex

Namespace App.Ui
Partial Friend Class PrintOptionsForm
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Adds three cells per call: the period's time range and label, its duration, and a total
	''' column that is filled only on the last index. An index past the list gives two blank cells
	''' and adds nothing to btTotal. btTotal is ByRef, so the caller's running sum grows across
	''' calls.
	''' </summary>
	Private Sub AddRowCells(ByRef aDetail As clPrintData.RowDetail, ByVal btIndex As Integer, ByVal sglAL As List(Of PeriodLine), ByRef btTotal As Integer)
	Dim rwItem As PeriodLine
	Dim btTotalRest As Integer

		'get total for this shift
		If btIndex < sglAL.Count() Then
			btTotal += GetPeriodMinutes(sglAL(btIndex).Period)

			' Start and end times are turned into Dates on today's date only so that they can be
			' formatted with the same time pattern.
			aDetail.Cells.AddText(sglAL(btIndex).Period.StartTime.ToDate(Now(), False).ToString(StringTable.StringTable.GetMessageText(67500)) & StringTable.StringTable.GetMessageText(5448) & sglAL(btIndex).Period.EndTime.ToDate(Now(), False).ToString(StringTable.StringTable.GetMessageText(67500)) & StringTable.StringTable.GetMessageText(25286) & sglAL(btIndex).Label, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
			aDetail.Cells.AddText(FormatMinutes(GetPeriodMinutes(sglAL(btIndex).Period)), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
		Else
			aDetail.Cells.AddText("", modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
			aDetail.Cells.AddText("", modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
		End If

		' The total is recomputed over the whole list rather than taken from btTotal. For periods
		' of 60 and 90 minutes, index 1 is the last one and the cell shows the formatted 150.
		If btIndex = (sglAL.Count() - 1) Then
			'at last item so produce total
			btTotalRest = 0
			For Each rwItem In sglAL
				btTotalRest += GetPeriodMinutes(rwItem.Period)
			Next
			aDetail.Cells.AddText(FormatMinutes(btTotalRest), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
		Else
			'not last item
			aDetail.Cells.AddText("", modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
		End If
	End Sub

	''' <summary>
	''' Times are compared and subtracted as numbers. If the start is after the end, the end moves
	''' to the next day: start 1320 and end 120 give 120 + 1440 - 1320 = 240. Equal times give 0.
	''' </summary>
	Private Function GetPeriodMinutes(ByVal cPeriod As clPeriod) As Integer
		If (cPeriod.StartTime > cPeriod.EndTime) Then
			'shift runs past midnight
			GetPeriodMinutes = (cPeriod.EndTime + 1440) - cPeriod.StartTime
		Else
			GetPeriodMinutes = cPeriod.EndTime - cPeriod.StartTime
		End If
	End Function

	Private Function FormatMinutes(ByVal btA As Integer) As String
		Dim btMins As Integer

		' Zero minutes prints as an empty cell rather than a zero duration.
		If (btA = 0) Then
			FormatMinutes = ""
		Else
			' The remainder is removed first, so the division by 60 is exact: 135 gives 15 minutes
			' and 2 hours.
			btMins = btA Mod 60
			FormatMinutes = Format(CInt((btA - btMins) / 60), StringTable.StringTable.GetMessageText(5324)) & StringTable.StringTable.GetMessageText(24932) & Format(btMins, StringTable.StringTable.GetMessageText(80660))
		End If
	End Function

	Private Sub LoadTimesheets()
	Dim btI As Integer
	Dim btJ As Integer
	Dim dtSh As Date
	Dim dtWeek As Date
	Dim AL As ObsaTo.Core.TimesheetList

		' lstSort acts as a staging list of start dates, and WeeksList is built from it. Both are
		' cleared so a reload shows no stale weeks.
		lstSort.Items.Clear()

		'delete existing in listview
		Call WeeksList.Items.Clear()

		' If the List call fails, AL is never used, lstSort stays empty and no weeks are shown.
		AL = Nothing

		'get timesheets of current user
		If (TimesheetUtilsv2_0.modAPITimesheetv2_0.List(Me, Cloud.Session.modSession.Username, ObsaTo.Core.TimesheetType.ORIGINAL, AL, True) = True) Then
			'add all start dates to sort list
			For btI = 0 To (AL.Count - 1)
				dtSh = AL(btI).StartDate
				lstSort.Items.Add(dtSh.ToString(StringTable.StringTable.GetMessageText(12760)))
			Next
		End If

		'add all weeks to ListView, latest first
		For btJ = (Me.lstSort.Items.Count - 1) To 0 Step -1
			' Each stored date string is parsed back with CDate, and entries that fail are
			' skipped. Walking lstSort from its end puts its last item at the top of WeeksList.
			Try
				dtWeek = CDate(Me.lstSort.Items.Item(btJ))
				' The end date is start plus 13 days for fortnightly timesheets, or plus 6
				' otherwise. The Tag keeps the start Date for the export handler.
				Me.WeeksList.Items.Add(Format(dtWeek, StringTable.StringTable.GetMessageText(218742)) & StringTable.StringTable.GetMessageText(63582) & Format(dtWeek.AddDays(CDbl(IIf(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6))), StringTable.StringTable.GetMessageText(218742))).Tag = dtWeek
			Catch VbErr As Exception
				'skip entries that are not dates
			End Try
		Next

		'select first
		If (Me.WeeksList.Items.Count() > 0) Then
			' Selecting the first item means preview, print and export work at once without the
			' user picking a week.
			Me.WeeksList.Items.Item(0).Selected = True
		End If
	End Sub

	Private Sub OnCloseClicked(ByVal sender As System.Object, ByVal e As System.EventArgs)
		'close form
		Call Me.Close()
	End Sub

	Private Sub OnPreviewClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPreview.Click
	Dim PP As Form

		'a printer is needed
		If (PrinterSettings.InstalledPrinters.Count = 0) Then
			Call MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(224988), MsgBoxStyle.OkOnly, Nothing)
			Exit Sub
		End If

		If (Me.WeeksList.SelectedItems.Count = 0) Then
			If (_comodFiles.GarviDex.FortnightlyTimesheet = True) Then
				Call MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(226498), MsgBoxStyle.OkOnly, Nothing)
			Else
				Call MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(218758), MsgBoxStyle.OkOnly, Nothing)
			End If
			Exit Sub
		End If

		Call BuildPrintData(False)

		' With more than 15 columns in a section, the yes/no answer sets _isDisposing, which
		' OnPrintPage passes on as the wide-print choice. With fewer columns, the flag keeps its
		' False value from the previous run's reset.
		If (Me._printData.MaxColumnsInASection() > 15) Then
			'ask whether to print two pages wide
			If (MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(226572), MsgBoxStyle.YesNo, Nothing) = DialogResult.Yes) Then
				Me._isDisposing = True
			Else
				Me._isDisposing = False
			End If
		End If

		'create print preview
		Me.PreviewDialog = New GoodPrintPreviewDialog()
		PP = Me.PreviewDialog

		' The skinning helper takes a plain Form, so the dialog is cast back to keep its typed
		' reference.
		Call Helpers2.SkinModule.SkinFormAndFitScreen(PP, True)
		Me.PreviewDialog = CType(PP, GoodPrintPreviewDialog)

		Me.PreviewDialog.Document = Me.PrintDocument
		Me.PreviewDialog.WindowState = FormWindowState.Maximized
		Call Me.PreviewDialog.ShowDialog(Me)
		' A dialog shown with ShowDialog is not disposed when it closes, so it is disposed here.
		Call Me.PreviewDialog.Dispose()

		' Reset so the next preview or print does not inherit this run's wide-print choice.
		Me._isDisposing = False
	End Sub

	Private Sub OnPrintClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
	Dim cmdPrintDialog1 As PrintDialog

		If (Me.WeeksList.SelectedItems.Count <> 0) Then
			Call BuildPrintData(False)

			If (Me._printData.MaxColumnsInASection() > 15) Then
				'ask whether to print two pages wide
				If (MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(226572), MsgBoxStyle.YesNo, Nothing) = DialogResult.Yes) Then
					Me._isDisposing = True
				Else
					Me._isDisposing = False
				End If
			End If

			cmdPrintDialog1 = Me.PrintDialog
			cmdPrintDialog1.Document = Me.PrintDocument

			' Print runs only if the user confirms the dialog. Cancelling still resets the
			' wide-print flag below.
			If (cmdPrintDialog1.ShowDialog(Me) = DialogResult.OK) Then
				'print on printer selected
				cmdPrintDialog1.Document.Print()
			End If

			cmdPrintDialog1 = Nothing
			Me._isDisposing = False
		Else
			If (_comodFiles.GarviDex.FortnightlyTimesheet = True) Then
				Call MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(226498), MsgBoxStyle.OkOnly, Nothing)
			Else
				Call MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(218758), MsgBoxStyle.OkOnly, Nothing)
			End If
		End If
	End Sub

	Private Sub OnMarginsClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
		'show print margins
		Call New ExportLibrary.PrintMarginsForm().ShowDialog(Me)
	End Sub

	Private Sub OnPrintPage(ByVal sender As System.Object, ByVal ev As System.Drawing.Printing.PrintPageEventArgs)
	Dim btStSec As Integer
	Dim ilMargins As _comodMain.clMargins

		'set margins from local print options
		ilMargins = New _comodMain.clMargins
		' All four margins from the local options are scaled by the same factor before being
		' handed to the printer.
		ilMargins.Left = CSng(_comodFiles.LocOpts.Printing.LeftMargin * 39.37)
		ilMargins.Top = CSng(_comodFiles.LocOpts.Printing.TopMargin * 39.37)
		ilMargins.Right = CSng(_comodFiles.LocOpts.Printing.RightMargin * 39.37)
		ilMargins.Bottom = CSng(_comodFiles.LocOpts.Printing.BottomMargin * 39.37)

		btStSec = 0
		' _isEvenPage is passed in and may be toggled below, so its value carries from one page to
		' the next.
		_printer.PrintPage(ev, RosterHelpers.HeaderTitle, RosterHelpers.HeaderSubtitle, ilMargins, True, Me._isDisposing, Me._isEvenPage, False, btStSec)

		' Section 0 is checked. The page parity flips after each page when that section is marked
		' two pages wide or the user chose wide printing.
		If (Me._printData.Sections.Item(btStSec).TwoPagesWide = True) Then
			_isEvenPage = Not _isEvenPage
		ElseIf (Me._isDisposing = True) Then
			_isEvenPage = Not _isEvenPage
		End If
	End Sub

	Private Sub OnHelpKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
		If (e.KeyCode = Keys.F1) Then
			'f1 help
			e.Handled = True
			Call StartVideoAssist()
		End If
	End Sub

	Private Sub OnExportClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
	Dim dtSt As Date
	Dim stTitle As String
	Dim stEnd As String

		If (Me.WeeksList.SelectedItems.Count = 0) Then
			If (_comodFiles.GarviDex.FortnightlyTimesheet = True) Then
				Call MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(226750), MsgBoxStyle.OkOnly, Nothing)
			Else
				Call MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(226838), MsgBoxStyle.OkOnly, Nothing)
			End If
			Exit Sub
		End If

		'start at last export folder
		Try
			' A stored folder that cannot be set is ignored, and the dialog opens at its default
			' location.
			Me.OutputDialog.SelectedPath = _comodFiles.LocOpts.Time.LastExportToFileLocation
		Catch VbErr As Exception
		End Try

		If (Me.OutputDialog.ShowDialog() <> DialogResult.OK) Then
			Exit Sub
		End If

		' BuildPrintData runs only after a folder is chosen, so cancelling does no build work.
		Call BuildPrintData(True)

		dtSt = CDate(Me.WeeksList.SelectedItems(0).Tag)
		stEnd = Format(dtSt.AddDays(CDbl(IIf(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6))), StringTable.StringTable.GetMessageText(226916))

		stTitle = StringTable.StringTable.GetMessageText(225988)
		' _isLoading switches the export title to a different message.
		If (Me._isLoading = True) Then
			stTitle = StringTable.StringTable.GetMessageText(226936)
		End If

		'save file to selected folder
		If (Me._printData.ExportToFile(Me, stTitle, stTitle & StringTable.StringTable.GetMessageText(4832) & Format(dtSt, StringTable.StringTable.GetMessageText(226916)) & StringTable.StringTable.GetMessageText(63582) & stEnd & StringTable.StringTable.GetMessageText(26342), Me.OutputDialog.SelectedPath, False, True) = True) Then
			'remember export folder
			Call _comodSerialise.ReadLocOpts(Me, "", "")
			_comodFiles.LocOpts.Time.LastExportToFileLocation = Me.OutputDialog.SelectedPath
			Call SaveLocalOptions(Me)
		End If
	End Sub
End Class
End Namespace
