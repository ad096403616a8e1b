' Builds printable clock-time report sections for one staff member or for all of them, and closes
' the dialog with OK once the shared pd print data holds at least one section. btnPrint_Click
' checks the chosen options, then calls AddStaffClocks for each eligible staff index, passing the
' local clock file list. AddStaffClocks reads each file's seven-day span from local storage and,
' when enabled, from the external location. It keeps only days inside the chosen range and appends
' one section of dated rows plus a total row. The staff combo stores each staff index as its key,
' and LocOpts decides whether terminated staff appear.
Namespace WelroDex
Partial Public Class frmAdminPrintClock

	Private Staff As clStaff
	Public pd As clPrintData
	Public itemDesctiption As String
	Public exportType As String
	Public exportFilename As String


	Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

		DialogResult = Windows.Forms.DialogResult.Cancel

	End Sub

	Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

		If Not optAll.Checked AndAlso Not optBetween.Checked Then
			MessageDialogs.MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.OkOnly, Nothing)
			Exit Sub
		End If

		' In this mode nothing is added, so OK depends only on whether the caller already filled
		' pd.
		If chkShowPaid.Checked Then

			If pd.Sections.Count = 0 Then
				MessageDialogs.MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.OkOnly, Nothing)
				Exit Sub
			End If

			itemDesctiption = ""
			exportType = ""
			exportFilename = ""

			DialogResult = Windows.Forms.DialogResult.OK
			Exit Sub

		End If

		Dim h As List(Of String) = GetLocalClockFileList()

		' Index 0 is the "All" entry that LoadCboStaff inserts ahead of the staff names.
		If cboStaff(False) = 0 Then

			For s As Integer = 0 To Staff.Count - 1
				If LocOpts.Time.ShowTerminated Then
					AddStaffClocks(pd, s, h)
				ElseIf Not Staff(s).IsTerminated Then
					AddStaffClocks(pd, s, h)
				End If
			Next

		Else

			' The key is the Staff index that LoadCboStaff stored with each name.
			AddStaffClocks(pd, CInt(cboStaff.SelectedKey), h)

		End If

		If pd.Sections.Count = 0 Then
			MessageDialogs.MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.OkOnly, Nothing)
			Exit Sub
		End If

		itemDesctiption = ""
		exportType = ""
		exportFilename = ""

		DialogResult = Windows.Forms.DialogResult.OK

	End Sub

	Private Sub AddStaffClocks(ByRef pd As clPrintData, ByVal s As Integer, ByVal mIn As List(Of String))

		Dim subtitle As String = ""

		If optBetween.Checked Then

			subtitle = " for the period from " & Format(dtpFrom.Value, "dd/MMM/yyyy") & " to " & Format(dtpTo.Value, "dd/MMM/yyyy")

		End If

		Dim sd As New clPrintData.SectionDetail(IIf(chkAdjustStart.Checked, "(Start times are adjusted to nearest 15 mins) ", "") & "Clock Times of " & Staff(s).FullName(Not LocOpts.ShowSurnameLast, False) & subtitle, 20, 15, 100, False)

		' The section is discarded when there are no clock files, so pd gains nothing for this
		' staff member.
		If Not mIn.Count > 0 Then
			Exit Sub
		End If

		mIn.Sort()

		Dim tm As Long = 0

		' Files are sorted and then walked from last to first; each row is inserted at the top, so
		' the finished section reads in ascending date order.
		For m As Integer = mIn.Count - 1 To 0 Step -1

			Dim dt = Nothing

			Try
				' The file name up to its first dot is taken as the start date of a seven-day
				' span; names that do not parse leave dt as Nothing and are skipped.
				dt = CDate(mIn.Item(m).Substring(0, mIn.Item(m).IndexOf(".")))
			Catch

			End Try

			If dt Is Nothing Then
				Continue For
			End If

			' A span is skipped only when it lies wholly outside the range. For example, with From
			' set to the 10th, a span starting on the 1st ends on the 7th and is dropped.
			If Not optAll.Checked AndAlso (dt.AddDays(6) < CDate(dtpFrom.Value.ToShortDateString) OrElse dt > CDate(dtpTo.Value.ToShortDateString)) Then

				Continue For

			End If


			Dim ct As clClockTimes = Nothing

			Dim ATCLocalClocks As ObsaTo.Core.ClockTimes = Nothing

			' Conversion happens only when the read reports success; otherwise ct stays Nothing
			' unless external data is merged in.
			If ClockTimeUtilsv2_0.modAPIClockTimev2_0.Read(Me, Cloud.Session.modSession.Username, dt, dt.AddDays(6), Nothing, ATCLocalClocks) Then

				ct = ClockTimeUtilsv2_0.modAPIClockTimev2_0.ConvertToclClockTimesForPrinting(ATCLocalClocks, dt)

			End If

			If GarviDex.ReadClockTimesFromExternalLocation Then

				Dim ATCExternalClocks As ObsaTo.Core.ClockTimes = Nothing
				ClockTimeUtilsv2_0.modAPIClockTimev2_0.Read(Me, GarviDex.ExternalClockFileUsername, dt, dt.AddDays(6), Nothing, ATCExternalClocks)
				Dim et = ClockTimeUtilsv2_0.modAPIClockTimev2_0.ConvertToclClockTimesForPrinting(ATCExternalClocks, dt)

				'Merge et with ct
				ct = MergeClockTimes(App.RosterHelpers.CurrentStaff, ct, et)

			End If

			If ct Is Nothing Then
				Continue For
			End If

			' Day offsets 6 to 0 map to dt+6 down to dt, and each day is filtered against the
			' range on its own.
			For ctD As Integer = 6 To 0 Step -1
				Dim dd = CDate(dt.AddDays(ctD))
				If Not optAll.Checked AndAlso (dd < CDate(dtpFrom.Value.ToShortDateString) OrElse dd > CDate(dtpTo.Value.ToShortDateString)) Then

					Continue For

				End If

				Dim entryIDX = ct.Days(ctD).Entries.IndexOf(Staff(s).Code)
				If entryIDX <> -1 Then
					If ct.Days(ctD).Entries(entryIDX).ClockTimes.Count > 0 Then
						Dim e = ct.Days(ctD).Entries(entryIDX)
						Dim tIn = e.ClockTimes(0).Time
						' Starts round up to the next quarter hour, so 8:07 becomes 8:15 and 8:52
						' becomes 9:00, while 8:00, 8:15, 8:30 and 8:45 stay as they are.
						If chkAdjustStart.Checked Then
							If tIn.Minute > 0 AndAlso tIn.Minute < 15 Then
								tIn.Minute = 15
							End If
							If tIn.Minute > 15 AndAlso tIn.Minute < 30 Then
								tIn.Minute = 30
							End If
							If tIn.Minute > 30 AndAlso tIn.Minute < 45 Then
								tIn.Minute = 45
							End If
							If tIn.Minute > 45 Then
								tIn.Hour += 1
								tIn.Minute = 0
							End If


						End If
						Dim rd As New clPrintData.RowDetail(15, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)

						rd.Cells.AddText(Format(dd, "ddd dd/MMM/yyyy"))
						' Worked time runs from the possibly adjusted first punch to the last
						' punch, less breaks. For example, 8:15 to 16:45 with 30 break minutes
						' gives 480, shown as 8.00.
						Dim tls As Integer = e.ClockTimes(e.ClockTimes.Count - 1).Time - tIn - e.TotalBreakMinutes
						tm += tls
						rd.Cells.AddText(Format(tls / 60, "0.00"))
						' A blank cell keeps the punches aligned under the alternating Clock
						' In/Clock Out headings when the first punch is not a clock-in.
						If Not e.ClockTimes(0).IsClockIn Then
							rd.Cells.AddText("")
						End If
						For i As Integer = 0 To e.ClockTimes.Count - 1
							If e.ClockTimes(i).IsAdded Then
								rd.Cells.AddText("*" & e.ClockTimes(i).Time.ToString(True))
							Else
								rd.Cells.AddText(e.ClockTimes(i).Time.ToString(True))
							End If
						Next

						sd.Rows.Insert(0, rd)

					End If
				End If

			Next

		Next

		If sd.Rows.Count > 0 Then
			Dim rd As New clPrintData.RowDetail(15, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)

			rd.Cells.AddText("Total Hours Worked")
			rd.Cells.AddText(Format(tm / 60, "0.00"))
			sd.Rows.Add(rd)
		End If


		Dim hr As New clPrintData.HeadingRowDetail(15, enumTextAlignment.MiddleCentre, 12, FontStyle.Bold)

		hr.Cells.AddText("Date", , clPrintData.enumBorders.ALL, clPrintData.enumBorders.BOTTOM)
		hr.Cells.AddText("Total Hours", , clPrintData.enumBorders.ALL, clPrintData.enumBorders.BOTTOM)

		' Columns after Date and Total Hours alternate between Clock In and Clock Out, up to the
		' widest row.
		For i As Integer = 1 To sd.ColumnCount(False) - 2
			hr.Cells.AddText(If(i Mod 2 = 1, "Clock In", "Clock Out"), , clPrintData.enumBorders.ALL, clPrintData.enumBorders.BOTTOM)
		Next

		sd.HeadingRows.Add(hr)

		If sd.Rows.Count > 0 Then
			pd.Sections.Add(sd)
		End If

	End Sub

	Private Sub frmAdminPrintClock_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

		Dim fg As Windows.Forms.Form = Me
		Helpers2.SkinModule.SkinFormAndFitScreen(fg, True)

	End Sub

	Private Sub LoadCboStaff()

		cboStaff.Clear()

		' Leading asterisks are stripped from names because terminated staff are marked with one
		' in the display text.
		Staff.Sort(True, False)
		For s As Integer = 0 To Staff.Count - 1
			Dim n = Staff(s).FullName(Not LocOpts.ShowSurnameLast, False)
			If n.StartsWith("*") Then
				n = n.Substring(1)
			End If
			If LocOpts.Time.ShowTerminated Then
				cboStaff.Add(n, IIf(Staff(s).IsTerminated, "*" & n, n), s, False)
			ElseIf Not Staff(s).IsTerminated Then
				cboStaff.Add(n, n, s, False)
			End If
		Next
		' "All" goes in at index 0 with an empty key; btnPrint_Click relies on that position.
		cboStaff.Insert(0, "All", "All", "")
		cboStaff.SelectFirstItem(False)

	End Sub

	Private Sub LoadCboLocations()

		cboLocations.Clear()

		' Location entries get ids counting up from 1 after the "All" entry at 0.
		cboLocations.Add(0, "All", App.RosterHelpers.ItemCount, False)

		Dim Locations As New List(Of ObsaTo.Core.LocationOptions)

		If UserSettings.Clock.LocAbbrevs.Count > 0 Then

			For i As Integer = 0 To UserSettings.Clock.LocAbbrevs.Count - 1
				Dim abr As String = UserSettings.Clock.LocAbbrevs.Keys(i)
				Dim desc As String = UserSettings.Clock.LocAbbrevs(abr)
				cboLocations.Add(i + 1, desc, abr, False)
			Next

		End If

		cboLocations(False) = 0

	End Sub

	Private Sub chkShowTerminated_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowTerminated.CheckedChanged

		' The options are read first so that writing back keeps the other saved settings, and the
		' staff list is then reloaded to apply the new filter.
		ReadLocOpts(Me, "", "")

		LocOpts.Time.ShowTerminated = chkShowTerminated.Checked

		WriteLocOpts(Me)

		LoadCboStaff()

	End Sub
End Class
End Namespace
