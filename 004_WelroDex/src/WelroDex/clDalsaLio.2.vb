' Builds the export text for one submitted timesheet and, while doing so, adds exception rows to
' the first section of ExceptionReport. The site's staff file is requested through the
' GetStaffFile event, and each sheet row is then matched to a staff record by its staff code.
' Unknown codes and staff terminated before the look-back cutoff get an exception row and add
' nothing to the export. Other eligible staff get their pay-day detail printed and, if their home
' site differs, a site exception row. Their summary and detail text is then appended under a
' payroll-code header.
Namespace WelroDex
    Partial Public Class clDalsaLio

        ''' <summary>
        ''' FromDate anchors every date test here. The termination cutoff is FromDate minus 13 days,
        ''' so a FromDate on day 20 of a month gives a cutoff on day 7.
        ''' </summary>
        Private Function BuildExceptionText(ByVal SubmittedSheet As clSubmittedItem, ByVal FromDate As Date) As String

            'Returns the export text and adds exception rows to the report

            Dim ReturnString As String = ""
            Dim Staff As clStaff
            Dim SLookup As ObsaTo.Core.StaffList
            Dim j As Integer
            Dim i As Integer, MaxI As Integer
            Dim RowDetail1, RowDetail2, RowDetail3 As clPrintData.RowDetail
            Dim StaffName As String
            Dim PayrollCode As String
            Dim SiteIndex As Integer
            Dim l As Integer
            Dim Payroll As String
            Dim RowHeader As String
            Dim RowContent As String
            Dim d As Integer, MaxD As Integer

            Staff = New clStaff
            SLookup = New ObsaTo.Core.StaffList

            ' try to get staff
            RaiseEvent GetStaffFile(SubmittedSheet.SiteName, Staff, SLookup, True)
            ' The GetStaffFile handler is expected to fill Staff and SLookup for this site;
            ' SLookup is not read again in this method. With an empty sheet, MaxI is -1, the loop
            ' never runs and an empty string is returned.
            MaxI = SubmittedSheet.Sheet.Rows.Count - 1

            For i = 0 To MaxI

                ' A result of -1 means the row's staff code has no match in the staff file. That
                ' case is handled by the first branch below.
                j = Staff.IndexOf(SubmittedSheet.Sheet.Rows(i).StaffCode, True)

                If j = -1 Then

                    ' The staff record is unknown, so the row shows the raw staff code where a
                    ' name would otherwise go. The rest of that row is message text plus the
                    ' submitted site.
                    RowDetail1 = New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
                    RowDetail1.Cells.AddText(SubmittedSheet.Sheet.Rows(i).StaffCode)
                    RowDetail1.Cells.AddText(CStr(GetLocalizedText(23088)))
                    RowDetail1.Cells.AddText(SubmittedSheet.FullSiteName)
                    RowDetail1.Cells.AddText(StringTable.StringTable.GetMessageText(23094))
                    RowDetail1.Cells.AddText(StringTable.StringTable.GetMessageText(23166))
                    ExceptionReport.Sections(0).Rows.Add(RowDetail1)

                ElseIf WasTerminatedBefore(Staff(j), FromDate.AddDays(-13)) Then

                    ' The exception text joins a message prefix, the cutoff date formatted with a
                    ' localized format string, and a suffix. This lets the report show the date
                    ' the staff member was tested against.
                    RowDetail2 = New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
                    RowDetail2.Cells.AddText(Staff(j).FullName(False, False, False, False))
                    RowDetail2.Cells.AddText(Staff(j).ExternalPayrollCode)
                    RowDetail2.Cells.AddText(SubmittedSheet.FullSiteName)
                    RowDetail2.Cells.AddText(CStr(GetLocalizedText(23174)) & Format(FromDate.AddDays(-13), CStr(GetLocalizedText(22826))) & StringTable.StringTable.GetMessageText(17374))
                    RowDetail2.Cells.AddText(StringTable.StringTable.GetMessageText(23166))
                    ExceptionReport.Sections(0).Rows.Add(RowDetail2)

                ElseIf Not Staff(j).DoNotShowOnTimesheet AndAlso Not Staff(j).AutoPay AndAlso Not Staff(j).IsContractor Then

                    ' Only staff who appear on the timesheet and are neither auto-pay nor
                    ' contractors reach this branch. Known staff failing this test are skipped
                    ' without any exception row or export text.
                    StaffName = Staff(j).FullName(False, False, False, False)
                    PayrollCode = Staff(j).ExternalPayrollCode

                    ' Pay-day detail is printed for every eligible row, even when the row later
                    ' contributes no export text.
                    PrintPayDayDetail(StaffName, PayrollCode, SubmittedSheet.Sheet.Rows(i), SubmittedSheet.FullSiteName, i, SubmittedSheet.Sheet, IsPayGroupIncluded(Staff(j)), IsPayGroupExcluded(Staff(j)))

                    'Check Site
                    SiteIndex = FindSiteIndex(_comodFiles.GarviDex.Sites, SubmittedSheet.FullSiteName)

                    ' A mismatch is raised when the submitted site is not in the site list, or
                    ' when its SiteName differs from the staff member's first listed site.
                    If SiteIndex = -1 OrElse _comodFiles.GarviDex.Sites(SiteIndex).SiteName <> Staff(j).Sites(0) Then

                        ' OK so site is different.
                        Payroll = StringTable.StringTable.GetMessageText(23240)
                        ' The message text is the fallback label shown when the staff member's
                        ' home site cannot be found in the site list.
                        l = _comodFiles.GarviDex.Sites.IndexOf(Staff(j).Sites(0))

                        If l <> -1 Then
                            Payroll = _comodFiles.GarviDex.Sites(l).FullSiteName
                        End If

                        RowDetail3 = New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
                        RowDetail3.Cells.AddText(StaffName)
                        RowDetail3.Cells.AddText(PayrollCode)
                        RowDetail3.Cells.AddText(SubmittedSheet.FullSiteName)
                        RowDetail3.Cells.AddText(StringTable.StringTable.GetMessageText(23256) & Payroll & CStr(GetLocalizedText(23282)))
                        RowDetail3.Cells.AddText(CStr(GetLocalizedText(23304)))
                        ExceptionReport.Sections(0).Rows.Add(RowDetail3)

                    End If

                    ' The header is built before the content but is only used if some content
                    ' results.
                    RowHeader = PayrollCode & StringTable.StringTable.GetMessageText(23314)

                    ' The day-range summaries are appended in a fixed order. The last two pass
                    ' True and an empty final argument, unlike the first three.
                    RowContent = BuildDayRangeSummary(StringTable.StringTable.GetMessageText(23334), StringTable.StringTable.GetMessageText(23342), CStr(GetLocalizedText(23354)), False, CStr(GetLocalizedText(23376)), FromDate, SubmittedSheet.Sheet.Rows(i), StaffName, PayrollCode, SubmittedSheet.FullSiteName)
                    RowContent &= BuildDayRangeSummary(CStr(GetLocalizedText(23334)), CStr(GetLocalizedText(23382)), CStr(GetLocalizedText(23410)), False, CStr(GetLocalizedText(12132)), FromDate, SubmittedSheet.Sheet.Rows(i), StaffName, PayrollCode, SubmittedSheet.FullSiteName)
                    RowContent &= BuildDayRangeSummary(CStr(GetLocalizedText(23334)), CStr(GetLocalizedText(23438)), CStr(GetLocalizedText(23454)), False, CStr(GetLocalizedText(23478)), FromDate, SubmittedSheet.Sheet.Rows(i), StaffName, PayrollCode, SubmittedSheet.FullSiteName)
                    RowContent = CStr(ConcatStrings(RowContent, BuildDayRangeSummary(CStr(GetLocalizedText(23484)), CStr(GetLocalizedText(23492)), CStr(GetLocalizedText(23508)), True, "", FromDate, SubmittedSheet.Sheet.Rows(i), StaffName, PayrollCode, SubmittedSheet.FullSiteName)))
                    RowContent = CStr(ConcatStrings(RowContent, BuildDayRangeSummary(CStr(GetLocalizedText(23532)), CStr(GetLocalizedText(23540)), CStr(GetLocalizedText(23568)), True, "", FromDate, SubmittedSheet.Sheet.Rows(i), StaffName, PayrollCode, SubmittedSheet.FullSiteName)))
                    RowContent = CStr(ConcatStrings(RowContent, FormatMinutesSummary(i, SubmittedSheet.Sheet)))

                    ' One split label is added per configured CSV column. When no columns are
                    ' configured, MaxD is -1 and this step adds nothing.
                    MaxD = GetEntryCount(_csvColumns) - 1

                    For d = 0 To MaxD
                        RowContent = CStr(ConcatStrings(RowContent, BuildSplitLabel(i, SubmittedSheet.Sheet, _csvColumns(d).FirstText, _csvColumns(d).SecondText)))
                    Next

                    If Not Staff(j).AutoPay Then
                        ' Each detail builder receives both the eligible-pay-group flag and the
                        ' included-pay-group flag for this staff member.
                        RowContent = CStr(ConcatStrings(RowContent, BuildDetailText(FromDate, i, SubmittedSheet.Sheet, StringTable.StringTable.GetMessageText(23578), StringTable.StringTable.GetMessageText(23586), StaffName, PayrollCode, SubmittedSheet.FullSiteName, HasEligiblePayGroup(Staff(j)), IsPayGroupIncluded(Staff(j)))))
                    End If

                    RowContent &= BuildDetailText(FromDate, i, SubmittedSheet.Sheet, CStr(GetLocalizedText(23592)), CStr(GetLocalizedText(23612)), StaffName, PayrollCode, SubmittedSheet.FullSiteName, HasEligiblePayGroup(Staff(j)), IsPayGroupIncluded(Staff(j)))
                    RowContent = CStr(ConcatStrings(RowContent, BuildDetailText(FromDate, i, SubmittedSheet.Sheet, CStr(GetLocalizedText(23618)), CStr(GetLocalizedText(23642)), StaffName, PayrollCode, SubmittedSheet.FullSiteName, HasEligiblePayGroup(Staff(j)), IsPayGroupIncluded(Staff(j)))))
                    RowContent &= BuildDetailText(FromDate, i, SubmittedSheet.Sheet, CStr(GetLocalizedText(23648)), CStr(GetLocalizedText(23670)), StaffName, PayrollCode, SubmittedSheet.FullSiteName, HasEligiblePayGroup(Staff(j)), IsPayGroupIncluded(Staff(j)))
                    RowContent &= BuildDetailText(FromDate, i, SubmittedSheet.Sheet, CStr(GetLocalizedText(23676)), CStr(GetLocalizedText(23702)), StaffName, PayrollCode, SubmittedSheet.FullSiteName, HasEligiblePayGroup(Staff(j)), IsPayGroupIncluded(Staff(j)))
                    RowContent = CStr(ConcatStrings(RowContent, BuildDetailText(FromDate, i, SubmittedSheet.Sheet, StringTable.StringTable.GetMessageText(23708), CStr(GetLocalizedText(23732)), StaffName, PayrollCode, SubmittedSheet.FullSiteName, HasEligiblePayGroup(Staff(j)), IsPayGroupIncluded(Staff(j)))))

                    ' A staff member whose summaries and details are all empty adds nothing to the
                    ' export, not even the header.
                    If RowContent <> "" Then
                        ReturnString = CStr(ConcatThreeStrings(ReturnString, RowHeader, RowContent))
                    End If

                End If

            Next

            ' The returned text holds one header-plus-content block per eligible staff row that
            ' had content, in sheet row order.
            Return ReturnString

        End Function

    End Class
End Namespace
