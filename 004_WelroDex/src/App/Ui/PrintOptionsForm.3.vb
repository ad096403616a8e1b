' Restores the last chosen timesheet print mode onto the form's radio buttons and builds printable
' data for the week selected in WeeksList. BuildPrintData reads the user's timesheet for that week
' and converts it to a clSubmitted for printing. It then takes one of three conversion paths
' depending on which radio button is checked. The result is stored in _printData and wrapped in a
' new clPrint kept in _printer. BuildPrintData needs a week to be selected before it is called.
Imports WelroDex
Imports WelroDex.Cloud.Session

Namespace App.Ui
Partial Friend Class PrintOptionsForm
    Inherits Form

    ''' <summary>
    ''' Display the print options
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RestorePrintSelection(ByVal sender As Object, ByVal e As EventArgs)

        ' If the stored option matches none of the four cases, no radio button is set here and the
        ' form keeps whatever was already checked.
        Select Case LocOpts.Time.LastSelectedPrintTSOpt

            Case modEnums.enmLastSelectedPrintTS.PRINT_TIMESHEET
                Me.rdoPrintTimesheet.Checked = True
            Case modEnums.enmLastSelectedPrintTS.PRINT_BY_PAY_GROUP
                Me.rdoPrintByPayGroup.Checked = True
            Case modEnums.enmLastSelectedPrintTS.PRINT_BY_DEPARTMENT
                Me.rdoPrintHoursByDepartment.Checked = True
            Case modEnums.enmLastSelectedPrintTS.PRINT_DETAILED
                Me.rdoPrintDetailedComparison.Checked = True

        End Select

        ' Cleared after the selection is restored, so the flag is False each time this handler
        ' finishes.
        Me._closeRequested = False

    End Sub

    ''' <summary>
    ''' Create a print data object with the current filters on screen
    ''' </summary>
    ''' <param name="bIgnoreHrsPerDay">hide values greater than hrs day</param>
    ''' <remarks></remarks>
    Private Sub BuildPrintData(ByVal bIgnoreHrsPerDay As Boolean)

        Dim dtDateSelected As Date
        Dim Timesheet As ObsaTo.Core.Timesheet
        Dim Submitted As clSubmitted

        ' This instance is only what StandAloneReadTimesheet receives; it is replaced by the
        ' converter's result further down.
        Submitted = New clSubmitted

        ' A date must be selected in WeeksList, or SelectedItems(0) throws; its Tag must hold a
        ' Date.
        Dim lvwSelectedDate As ListViewItem = Me.WeeksList.SelectedItems(0)
        dtDateSelected = lvwSelectedDate.Tag

        ' Timesheet starts as Nothing before the read, and the converter below works from whatever
        ' it holds afterwards.
        Timesheet = Nothing
        WelroDex._comodSerialise.StandAloneReadTimesheet(Me, modSession.Username, dtDateSelected, Nothing, Timesheet, Submitted, False, True, True)

        ' cErr starts as Nothing and is handed to the converter together with the selected date
        ' and the timesheet.
        Dim cErr As clSubmitted.clRows = Nothing
        ' All three print paths below use this converted object, not the one passed to the read.
        Submitted = WelroDex.TimesheetUtilsv2_0.ConvertToclSubmittedForPrinting(dtDateSelected, Timesheet, False, cErr)

        ' The department path and the fallback path make the same converter call. The only
        ' difference is the fifth of the run of True literals: True here, False in the fallback.
        ' The payroll flag is True when PayrollFormat is WAGELINK, WAGELINK_DEPARTMENT_XMLS,
        ' E_PAYROLL_CSV, XML or XML_DEPARTMENTS.
        If Me.rdoPrintHoursByDepartment.Checked Then

            ' rdoPrintHoursByDepartment.Checked is always True inside this branch, so the
            ' department flag passed here is True.
            _printData = modConvertToPrintableData.ConvertSubmittedTimesheetData(Me, Me.SelectedStaff, dtDateSelected, Submitted, Me.rdoPrintHoursByDepartment.Checked, Me.rdoPrintByPayGroup.Checked, bIgnoreHrsPerDay, LocOpts.Time.Submitting.ShowDollarsIntimesheet, GarviDex.PayrollFormat = WelroDex.modEnums.enmPayrollFormat.WAGELINK OrElse GarviDex.PayrollFormat = WelroDex.modEnums.enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS _
                                                                                        OrElse GarviDex.PayrollFormat = WelroDex.modEnums.enmPayrollFormat.E_PAYROLL_CSV OrElse GarviDex.PayrollFormat = WelroDex.modEnums.enmPayrollFormat.XML OrElse GarviDex.PayrollFormat = WelroDex.modEnums.enmPayrollFormat.XML_DEPARTMENTS, LocOpts.ShowSurnameLast, SelectedSite.FullSiteName, _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS),
                                                                                        True, True, True, True, True, _comodFiles.GlobalSettings.HrsAndCodesOnTSSummary, False, _comodFiles.GlobalSettings.PayGroupOnTSSummary)

        ElseIf Me.rdoPrintDetailedComparison.Checked Then

            ' The detailed comparison covers two weeks: the selected date and that date plus 7
            ' days, with clock times and rosters read for each.
            Dim udtClock As clClockTimes
            Dim udtClockNext As clClockTimes

            udtClock = WelroDex._comodSerialise.ReadLocalClockFile(modSession.Username, dtDateSelected, False, -1, False, False)
            udtClockNext = WelroDex._comodSerialise.ReadLocalClockFile(modSession.Username, dtDateSelected.AddDays(7), False, -1, False, False)

            Dim udtRoster As clRoster = New clRoster
            Dim udtRosterNext As clRoster = New clRoster

            Dim Roster As SolriNia.Core.Roster = New SolriNia.Core.Roster
            Dim RosterNext As SolriNia.Core.Roster = New SolriNia.Core.Roster

            Dim APIRoster As ObsaTo.Core.Roster = New ObsaTo.Core.Roster
            Dim APIRosterNext As ObsaTo.Core.Roster = New ObsaTo.Core.Roster

            ' The two ReadRoster calls differ in the date, the output objects and the thirteenth
            ' argument, which is False here and True for the next week.
            WelroDex._comodSerialise.ReadRoster(Me, dtDateSelected, Me.SelectedStaff, Me.StaffItems, Roster, Nothing, APIRoster, Nothing, udtRoster, False, False, False, False, True, False)
            WelroDex._comodSerialise.ReadRoster(Me, dtDateSelected.AddDays(7), Me.SelectedStaff, Me.StaffItems, RosterNext, Nothing, APIRosterNext, Nothing, udtRosterNext, False, False, False, True, True, False)

            ' udtRoster and udtRosterNext are rebuilt from the API rosters filled by ReadRoster,
            ' replacing the instances passed into those calls.
            udtRoster = WelroDex.RosterUtilsv2_0.modAPIRosterv2_0.ConvertToclRosterForPrinting(dtDateSelected, APIRoster)
            udtRosterNext = WelroDex.RosterUtilsv2_0.modAPIRosterv2_0.ConvertToclRosterForPrinting(dtDateSelected.AddDays(7), APIRosterNext)

            ' This calls the seven-argument BuildPrintData overload, not this Sub, and combines
            ' timesheet, clock and roster data for both weeks.
            _printData = BuildPrintData(SelectedSite.FullSiteName, dtDateSelected, Submitted, udtClock, udtClockNext, udtRoster, udtRosterNext)

        Else

            'new style all data available. Print out what you wish. Show all behaves the same straight UI
            _printData = modConvertToPrintableData.ConvertSubmittedTimesheetData(Me, Me.SelectedStaff, dtDateSelected, Submitted, Me.rdoPrintHoursByDepartment.Checked, Me.rdoPrintByPayGroup.Checked, bIgnoreHrsPerDay, LocOpts.Time.Submitting.ShowDollarsIntimesheet, GarviDex.PayrollFormat = WelroDex.modEnums.enmPayrollFormat.WAGELINK OrElse GarviDex.PayrollFormat = WelroDex.modEnums.enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS _
                                                                                        OrElse GarviDex.PayrollFormat = WelroDex.modEnums.enmPayrollFormat.E_PAYROLL_CSV OrElse GarviDex.PayrollFormat = WelroDex.modEnums.enmPayrollFormat.XML OrElse GarviDex.PayrollFormat = WelroDex.modEnums.enmPayrollFormat.XML_DEPARTMENTS, LocOpts.ShowSurnameLast, SelectedSite.FullSiteName, _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS),
                                                                                        True, True, True, True, False, _comodFiles.GlobalSettings.HrsAndCodesOnTSSummary, False, _comodFiles.GlobalSettings.PayGroupOnTSSummary)

        End If

        ' A new clPrint is created on every build from whichever _printData the chosen branch
        ' produced.
        _printer = New clPrint(_printData)

    End Sub

End Class
End Namespace
