' Prints the pay and roster figures for this control. The print path reads the saved timesheet or
' submission, picks the award and staff list, and allocates paid shifts if nothing has been
' submitted yet. It then turns the API roster into print data, builds roster, pays and summary
' pages, and shows a modal print form. A separate helper turns the summary list view into a
' printable table with running totals, and another works out a staff index from the day strip or
' the selected tab name.
Namespace WelroDex
#Region "uctPays"
Partial Class uctPays
    Inherits System.Windows.Forms.UserControl

#Region "Variables"

#End Region

#Region "Functions"

    ''' <summary>
    ''' Builds and shows the printed roster, pays and summary. SendByDepartment is passed through to
    ''' the print data builder. Each step overwrites what the previous one produced, so the order of
    ''' the reads, the conversion and the allocation below matters.
    ''' </summary>
    Public Sub ExtSend(ByVal SendByDepartment As Boolean)
        Dim lobjRoster As clRoster

        Dim lprtRoster As clPrintData
        Dim lprtPays As clPrintData
        Dim lprtSummary As clPrintData

        Dim lgrpPayGroup As clGroups.clPayGroup

        Dim lstrTitle As String
        Dim lstrMessage As String

        Dim lblnOption As Boolean
        Dim lblnShowHours As Boolean
        Dim lblnIsSubmitted As Boolean

        Dim lsubSubmitted As clSubmitted
        Dim ltsTimesheet As ObsaTo.Core.Timesheet
        Dim lcawAward As ObsaTo.Core.CustomisedAward
        Dim lstfStaff As clStaff

        ' mRoster is only used by the allocation step; the roster that is printed is replaced with
        ' the API conversion further down.
        lobjRoster = mRoster

        lprtRoster = New clPrintData
        lprtPays = New clPrintData
        lprtSummary = New clPrintData

        ' The pay group is looked up for the current clock time, not for the roster date.
        lgrpPayGroup = _comodFiles.Groups.GetPayGroupAt(Now)

        lstrTitle = ""
        lstrMessage = ""

        lblnOption = False
        lblnShowHours = Me.radHours.Checked

        lsubSubmitted = New clSubmitted
        ltsTimesheet = Nothing
        lblnIsSubmitted = False

        ' ltsTimesheet and lblnIsSubmitted go in as Nothing and False, and later steps depend on
        ' this call to fill them.
        _comodSerialise.ReadSubmittedOrTimesheet(Nothing, Cloud.Session.modSession.Username, App.RosterHelpers.RosterDate, ltsTimesheet, lsubSubmitted, True, True, lblnIsSubmitted, False)

        lcawAward = _comodMain.UseCustomisedAwardFromTimesheetOrServer(ltsTimesheet, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward)

        ' Replaces the submission read above with one converted from the timesheet, so every later
        ' step prints from the timesheet data.
        lsubSubmitted = TimesheetUtilsv2_0.modAPITimesheetv2_0.ConvertToclSubmittedForPrinting(App.RosterHelpers.RosterDate, ltsTimesheet, False, Nothing)

        lstfStaff = App.RosterHelpers.CurrentStaff

        ' Falls back to the current staff list when the converted submission has no staff.
        If lsubSubmitted IsNot Nothing AndAlso lsubSubmitted.Staff.Count > 0 Then
            lstfStaff = lsubSubmitted.Staff
        End If

        ' A submitted timesheet is printed as stored. Shifts are only allocated to pay minutes
        ' while the timesheet is still unsubmitted.
        If Not lblnIsSubmitted Then
            lsubSubmitted.AllocateAllPaidShiftsToPayMinutes(Me.ParentForm, Cloud.Session.modSession.Username, lstfStaff, App.RosterHelpers.RosterDate, True, App.RosterHelpers.GetSubmittedForPrinting(Nothing, App.RosterHelpers.RosterDate, True), lobjRoster, _comodMain.GetEightWeekOrFourWeekOr2WeekBaseTS(Nothing, True, "", Not _comodFiles.GarviDex.FortnightlyTimesheet, App.RosterHelpers.RosterDate, lgrpPayGroup, False, False), True, Not _comodFiles.GarviDex.FortnightlyTimesheet, lcawAward, False)
        End If

        lobjRoster = RosterUtilsv2_0.modAPIRosterv2_0.ConvertToclRosterForPrinting(App.RosterHelpers.RosterDate, mRosterAPIv2_0)

        ' Fills the three print data objects, the title and the message. A False result ends the
        ' method before any dialog is created.
        If Not RosterPrinting2.RosterPrintHelper.BuildRosterPrintData(Me.ParentForm, lprtRoster, lprtPays, lprtSummary, lstfStaff, lobjRoster, App.RosterHelpers.RosterDate, SendByDepartment, lblnOption, lsubSubmitted, App.RosterHelpers.RosterType, App.RosterHelpers.RotationWeek2, App.RosterHelpers.DepartmentFilter, Me.tbcPays.SelectedTab.Name = Me.tabHours.Name, Me.radHours.Checked, Me.chkIncludeWorkedHoursOnly.Checked, GetDepartmentFilter(), lstrTitle, lstrMessage) Then
            Exit Sub
        End If

        ' Both branches pass identical arguments, so only the form type differs.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            Dim lfrmOptions As New PayrollPrinting.PrintOptionsForm(App.RosterHelpers.HeaderTitle, App.RosterHelpers.HeaderSubtitle, lstrTitle, StringTable.StringTable.GetMessageText(782982), StringTable.StringTable.GetMessageText(1005174) & Format(App.RosterHelpers.RosterDate, StringTable.StringTable.GetMessageText(226916)), lprtRoster, True, False, lprtPays, lprtSummary, StringTable.StringTable.GetMessageText(989308), Nothing, False, False, StringTable.StringTable.GetMessageText(1005200), True, False, True, True, Nothing, False, "", "", False, modEnums.enumRosterType.NORMAL_ROSTER)

            ' Output is regenerated on each page change. The handler is removed after the modal
            ' dialog closes. A new delegate for the same shared method compares equal to the one
            ' that was added, so the removal matches.
            lfrmOptions.AddPageChangedHandler(New RosterPrinting.RosterPrintForm.PageChangedHandler(AddressOf RosterPrinting2.RosterPrintHelper.GenerateRosterPrintOutput))
            lfrmOptions.chkDepartmentPerPage.Visible = True
            lfrmOptions.ShowDialog(Me)
            lfrmOptions.RemovePageChangedHandler(New RosterPrinting.RosterPrintForm.PageChangedHandler(AddressOf RosterPrinting2.RosterPrintHelper.GenerateRosterPrintOutput))
        Else
            Dim lfrmPrint As New RosterPrinting.RosterPrintForm(App.RosterHelpers.HeaderTitle, App.RosterHelpers.HeaderSubtitle, lstrTitle, StringTable.StringTable.GetMessageText(782982), StringTable.StringTable.GetMessageText(1005174) & Format(App.RosterHelpers.RosterDate, StringTable.StringTable.GetMessageText(226916)), lprtRoster, True, False, lprtPays, lprtSummary, StringTable.StringTable.GetMessageText(989308), Nothing, False, False, StringTable.StringTable.GetMessageText(1005200), True, False, True, True, Nothing, False, "", "", False, modEnums.enumRosterType.NORMAL_ROSTER)

            lfrmPrint.AddPageChangedHandler(New RosterPrinting.RosterPrintForm.PageChangedHandler(AddressOf RosterPrinting2.RosterPrintHelper.GenerateRosterPrintOutput))
            lfrmPrint.chkDepartmentPerPage.Visible = True
            lfrmPrint.ShowDialog(Me)
            lfrmPrint.RemovePageChangedHandler(New RosterPrinting.RosterPrintForm.PageChangedHandler(AddressOf RosterPrinting2.RosterPrintHelper.GenerateRosterPrintOutput))
        End If

    End Sub

    ''' <summary>
    ''' Copies the summary list view into a single printed section with three columns, followed by a
    ''' totals row.
    ''' </summary>
    Private Function createSummaryReport() As clPrintData
        Dim lintIndex As Integer

        Dim lcolRowData As clPrintData.RowDetail
        Dim lrowRow As clPrintData.RowDetail

        Dim lsecSection As clPrintData.SectionDetail
        Dim lprdHeading As clPrintData.HeadingRowDetail

        Dim lsngTotal As Single
        Dim lsngValue As Single

        Dim ldblTotalMinutes As Double
        Dim ldblCategoryMinutes As Double

        Dim lstrData As String

        Dim lprtReport As clPrintData

        lprtReport = New clPrintData

        ' The title covers the roster start date through 13 days later for fortnightly rosters, or
        ' 6 days later otherwise. For example, a start on day 1 ends on day 14 or on day 7.
        lsecSection = New clPrintData.SectionDetail(StringTable.StringTable.GetMessageText(522156) & Format(App.RosterHelpers.RosterDate, StringTable.StringTable.GetMessageText(218742)) & StringTable.StringTable.GetMessageText(63582) & Format(App.RosterHelpers.RosterDate.AddDays(CDbl(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))), StringTable.StringTable.GetMessageText(226154)), 50, 28, 100, False)

        lprdHeading = New clPrintData.HeadingRowDetail(40, modPrint.enumTextAlignment.MiddleCentre, 14, Drawing.FontStyle.Bold, False)

        lprdHeading.Cells.AddText(StringTable.StringTable.GetMessageText(319434))
        lprdHeading.Cells.AddText(StringTable.StringTable.GetMessageText(522104))
        lprdHeading.Cells.AddText(StringTable.StringTable.GetMessageText(522132))
        lsecSection.HeadingRows.Add(lprdHeading)

        lsngTotal = 0

        ldblTotalMinutes = 0

        ' The list view is read in pairs: the label comes from item i-1 and the value from item
        ' i's last column. The last two items are skipped. With 8 items, i takes the values 1, 3
        ' and 5, so items 0 to 5 are printed and items 6 and 7 are not.
        For lintIndex = 1 To Me.lvwSummary.Items.Count - 3 Step 2
            lrowRow = New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, Me.ROSTER_STRIP_HEIGHT, Drawing.FontStyle.Regular)

            lrowRow.Cells.AddText(Me.lvwSummary.Items(lintIndex - 1).Text)
            lrowRow.Cells.AddText(Me.lvwSummary.Items(lintIndex).SubItems(Me.lvwSummary.Columns.Count - 1).Text)

            ' Text that cannot be parsed adds 0. The total is built from the displayed, already
            ' formatted text, so display rounding carries into it.
            Single.TryParse(Me.lvwSummary.Items(lintIndex).SubItems(Me.lvwSummary.Columns.Count - 1).Text, lsngValue)
            lsngTotal += lsngValue

            lstrData = ""

            ' The third column is filled only when the row has a Tag, the user may see financials,
            ' and the Tag element in the second-to-last column converts to True. A numeric string
            ' such as "0" gives False.
            If Me.lvwSummary.Items(lintIndex).Tag IsNot Nothing Then
                If _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) Then
                    If CBool(Me.lvwSummary.Items(lintIndex).Tag(Me.lvwSummary.Columns.Count - 2).ToString()) Then
                        lstrData = StringTable.StringTable.GetMessageText(32352) & Format(Me.lvwSummary.Items(lintIndex).Tag(Me.lvwSummary.Columns.Count - 2), StringTable.StringTable.GetMessageText(17134))
                    End If
                End If
            End If

            lrowRow.Cells.AddText(lstrData)

            ' The prefix is stripped and the rest parsed back to get the minutes. An empty cell
            ' parses to 0, so hidden rows add nothing to the minutes total.
            Double.TryParse(Replace(lstrData, StringTable.StringTable.GetMessageText(32352), ""), ldblCategoryMinutes)
            ldblTotalMinutes += ldblCategoryMinutes

            lsecSection.Rows.Add(lrowRow)
        Next

        ' The closing row holds the summed values and the summed minutes, formatted the same way
        ' as the category rows.
        lcolRowData = New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, Me.ROSTER_STRIP_HEIGHT, Drawing.FontStyle.Regular)
        lcolRowData.Cells.AddText(StringTable.StringTable.GetMessageText(248014))
        lcolRowData.Cells.AddText(Format(lsngTotal, StringTable.StringTable.GetMessageText(17134)))
        lcolRowData.Cells.AddText(StringTable.StringTable.GetMessageText(32352) & Format(ldblTotalMinutes, StringTable.StringTable.GetMessageText(17134)))

        lsecSection.Rows.Add(lcolRowData)

        lprtReport.Sections.Add(lsecSection)

        Return lprtReport

    End Function

    ''' <summary>
    ''' Returns the staff index the current view refers to, or -1 when no single employee is
    ''' selected.
    ''' </summary>
    Private Function GetStaffIndexForRosterByEmployee() As Integer
        Dim lintIndex As Integer

        ' During capture the selected day strip item is converted to an integer. Any failure, such
        ' as having no selection, gives -1.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            Try
                lintIndex = CInt(Me.NewLookDayStrip().Items(Me.NewLookDayStrip().ReadSelectedIndex()))
            Catch tmpEx As Exception
                lintIndex = -1
            End Try
        ElseIf Me.tbcPays.SelectedTab.Name = StringTable.StringTable.GetMessageText(1004968) Then
            lintIndex = -1
        Else
            ' The tab name is split on underscores and the third part is converted. For example,
            ' "x_y_12" gives 12. Names reaching this line need at least three parts, and the third
            ' must convert to an integer.
            lintIndex = CInt(Me.tbcPays.SelectedTab.Name.Split("_"c)(2))
        End If

        Return lintIndex

    End Function

#End Region

End Class
#End Region
End Namespace
