' Turns a submitted timesheet into one text block of payroll entries and records problem rows in
' the shared ExceptionReport. Each sheet row is matched by staff code against the site staff list.
' Rows with an unknown code or an early termination become exception rows only. Rows for other
' visible, non-AutoPay, non-contractor staff get pay-day detail printed and an entry built from
' the day-range, minutes, split-label and detail builders. The class must already hold
' ExceptionReport, with at least one section, and _csvColumns before this runs.
Imports WelroDex.StaffUtilsv2_0
Imports WelroDex.StaffUtilsv2_0._StaffListItem
Imports WelroDex.GarviDexSettingsUtilsv2_0._GarviDexSites

Namespace WelroDex
Partial Public Class clDalsaLio
#Region "Broken Down Components For Easier Maintenance"

#Region "Processing Timesheets"

    ''' <summary>
    ''' Returns the entries of all included staff joined in sheet row order, or an empty string when
    ''' the sheet has no rows or no row qualifies.
    ''' </summary>
    Public Function ProcessTimesheetAPI(PayrollSiteCode As String, PayrollGarviDex As ObsaTo.Core.GarviDexSettings, SiteStaffList As ObsaTo.Core.StaffList, TS As clSubmittedItem, EndDate As Date) As String

        Dim RTN As String, ThisItem As String
        Dim i As Integer, EOT As Integer
        Dim CurrentStaffMember As ObsaTo.Core.StaffListItem
        Dim StaffName As String, StaffCode As String
        Dim SiteStaffIdx As Integer

        'Phase II Requirements
        Dim ThisCode As String
        Dim SiteIdx As Integer, LochSiteName As String
        Dim LochSiteIdx As Integer
        Dim ColumnIdx As Integer


        RTN = ""
        ' EOT is the last row index, so an empty sheet gives -1, the loop never runs and "" is
        ' returned.
        EOT = TS.Sheet.Rows.Count - 1

        i = 0
        Do While i <= EOT                                                   'Loop thru once to collect payroll into individual businesses
            ' A result of -1 means the code is not in SiteStaffList; any other value indexes
            ' SiteStaffList.Items for the rest of this pass.
            SiteStaffIdx = modAPIStaffv2_0.IndexOf(SiteStaffList, TS.Sheet.Rows(i).StaffCode, True)
            If SiteStaffIdx = -1 Then    'The StaffCode isn't found in the staff list.
                ' Every exception row here has five cells in the same column order: name or code,
                ' payroll code, timesheet site, date or home site, then a blank.
                Dim MissingRow As New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
                With MissingRow
                    .Cells.AddText(TS.Sheet.Rows(i).StaffCode)
                    .Cells.AddText("")
                    .Cells.AddText(TS.FullSiteName)
                    .Cells.AddText("")
                    .Cells.AddText("")
                End With
                ExceptionReport.Sections(0).Rows.Add(MissingRow)
            ElseIf modAPIStaffListItem.WasTerminatedBefore(SiteStaffList.Items(SiteStaffIdx), EndDate.AddDays(-13)) Then
                ' Staff terminated before EndDate minus 13 days are reported, not paid; with
                ' EndDate 28/03/2024 the cutoff is 15/03/2024, the first day of the 14-day span,
                ' and it is shown in the fourth cell.
                Dim TerminatedRow As New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
                With TerminatedRow
                    .Cells.AddText(modAPIStaffListItem.FullName(PayrollSiteCode, SiteStaffList.Items(SiteStaffIdx), False, False, False, False, False, False, False, False))
                    .Cells.AddText(SiteStaffList.Items(SiteStaffIdx).ExternalPayrollCode)
                    .Cells.AddText(TS.FullSiteName)
                    .Cells.AddText("" & Format(EndDate.AddDays(-13), "dd/MM/yyyy") & "")
                    .Cells.AddText("")
                End With
                ExceptionReport.Sections(0).Rows.Add(TerminatedRow)
            Else
                CurrentStaffMember = SiteStaffList.Items(SiteStaffIdx)
                ' Hidden, AutoPay and contractor staff fall through all three checks, so they add
                ' neither output nor an exception row.
                If Not CurrentStaffMember.HideOnTimesheet Then
                    If Not CurrentStaffMember.AutoPay Then    'Process Non-AutoPayStaff
                        If Not CurrentStaffMember.IsContractor Then
                            StaffName = modAPIStaffListItem.FullName(PayrollSiteCode, SiteStaffList.Items(SiteStaffIdx), False, False, False, False, False, False, False, False)
                            StaffCode = CurrentStaffMember.ExternalPayrollCode

                            ' Pay-day detail is printed for every included row, whether or not the
                            ' site check below raises an exception.
                            PrintPayDayDetail(StaffName, StaffCode, TS.Sheet.Rows(i), TS.FullSiteName, i, TS.Sheet, IsListItemEligible(CurrentStaffMember), IsListItemRejected(CurrentStaffMember))

                            'Phase II Add On: Separating Payroll by Business
                            SiteIdx = modAPIGarviDexSites.IndexOfFullSiteName(PayrollGarviDex.Sites, TS.FullSiteName)
                            ' OrElse stops Sites(-1) from ever being read when the timesheet site
                            ' is unknown. Sites(0) is read unguarded, so each included staff
                            ' member needs at least one site. A mismatch is only reported; the
                            ' entry is still built.
                            If SiteIdx = -1 OrElse PayrollGarviDex.Sites(SiteIdx).SiteName <> CurrentStaffMember.Sites(0) Then
                                LochSiteName = ""
                                ' If the staff member's first site is not in the payroll settings,
                                ' LochSiteName stays empty and the fourth cell is blank.
                                LochSiteIdx = modAPIGarviDexSites.IndexOf(PayrollGarviDex.Sites, CStr(CurrentStaffMember.Sites(0)))
                                If LochSiteIdx <> -1 Then
                                    LochSiteName = PayrollGarviDex.Sites(LochSiteIdx).FullSiteName
                                End If
                                Dim SiteRow As New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
                                With SiteRow
                                    .Cells.AddText(StaffName)
                                    .Cells.AddText(StaffCode)
                                    .Cells.AddText(TS.FullSiteName)
                                    .Cells.AddText("" & LochSiteName & "")
                                    .Cells.AddText("")
                                End With
                                ExceptionReport.Sections(0).Rows.Add(SiteRow)
                            End If

                            ' The payroll code is kept apart from ThisItem, so it is written only
                            ' if the builders produce some text.
                            ThisCode = StaffCode & ""
                            ThisItem = BuildDayRangeSummary("Common", "", "", False, "", EndDate, TS.Sheet.Rows(i), StaffName, StaffCode, TS.FullSiteName)
                            ThisItem &= BuildDayRangeSummary("Common", "", "", False, "", EndDate, TS.Sheet.Rows(i), StaffName, StaffCode, TS.FullSiteName)
                            ThisItem &= BuildDayRangeSummary("Common", "", "", False, "", EndDate, TS.Sheet.Rows(i), StaffName, StaffCode, TS.FullSiteName)
                            ThisItem &= BuildDayRangeSummary("", "", "", True, "", EndDate, TS.Sheet.Rows(i), StaffName, StaffCode, TS.FullSiteName)
                            ThisItem &= BuildDayRangeSummary("", "", "", True, "", EndDate, TS.Sheet.Rows(i), StaffName, StaffCode, TS.FullSiteName)
                            ThisItem &= FormatMinutesSummary(i, TS.Sheet)

                            ' One split label per configured CSV column, appended in _csvColumns
                            ' order, so that list fixes the field order within each entry.
                            For ColumnIdx = 0 To _csvColumns.Count - 1
                                ThisItem &= BuildSplitLabel(i, TS.Sheet, _csvColumns(ColumnIdx).FirstText, _csvColumns(ColumnIdx).SecondText)
                            Next

                            If Not CurrentStaffMember.AutoPay Then
                                ThisItem &= BuildDetailText(EndDate, i, TS.Sheet, "", "", StaffName, StaffCode, TS.FullSiteName, IsListItemIncluded(CurrentStaffMember), IsListItemEligible(CurrentStaffMember))
                            End If
                            ThisItem &= BuildDetailText(EndDate, i, TS.Sheet, "", "", StaffName, StaffCode, TS.FullSiteName, IsListItemIncluded(CurrentStaffMember), IsListItemEligible(CurrentStaffMember))
                            ThisItem &= BuildDetailText(EndDate, i, TS.Sheet, "", "", StaffName, StaffCode, TS.FullSiteName, IsListItemIncluded(CurrentStaffMember), IsListItemEligible(CurrentStaffMember))
                            ThisItem &= BuildDetailText(EndDate, i, TS.Sheet, "", "", StaffName, StaffCode, TS.FullSiteName, IsListItemIncluded(CurrentStaffMember), IsListItemEligible(CurrentStaffMember))
                            ThisItem &= BuildDetailText(EndDate, i, TS.Sheet, "", "", StaffName, StaffCode, TS.FullSiteName, IsListItemIncluded(CurrentStaffMember), IsListItemEligible(CurrentStaffMember))
                            ThisItem &= BuildDetailText(EndDate, i, TS.Sheet, "", "", StaffName, StaffCode, TS.FullSiteName, IsListItemIncluded(CurrentStaffMember), IsListItemEligible(CurrentStaffMember))

                            ' If every builder returned an empty string, the staff member adds
                            ' nothing to the result, not even a bare payroll code.
                            If ThisItem <> "" Then
                                RTN = RTN & ThisCode & ThisItem
                            End If
                        End If
                    End If
                End If
            End If
            i += 1
        Loop
        ' Entries are joined with no separator added here; any delimiters must come from the
        ' builder methods.
        Return RTN
    End Function


#End Region

#End Region

End Class
End Namespace
