' Builds printable pay-analysis data from staff, roster and time-clock records.
' ConvertTimeClockByStaffData looks up the pay group for the start date, builds one formatted
' section for a named staff member or one for each qualifying staff member, and returns them in a
' new clPrintData. BuildFortnightlyRosterSection fills a clSubmitted timesheet from the roster
' over seven or fourteen days and allocates its paid shifts under a customised award. It then
' appends a section to the caller's print data with each staff member's daily wages, a totals row
' and column styling. The GarviDex.FortnightlyRoster flag sets the day count, header format and
' font sizes throughout.
Namespace WelroDex
Partial Public Module modConvertToPrintableData

#Region " Pay Analysis "

    Public Function ConvertTimeClockByStaffData(ByVal stfUse As clStaff, ByVal TwoPagesWide As Boolean, ByVal useRoster As clRoster, ByVal ShowSurnameLast As Boolean, ByVal StartDate As Date, ByVal useClock As clClockTimes, Optional ByVal SingleStaffMember As String = "", Optional ByVal Department As String = "") As clPrintData

        '======================================================================================================
        ' Process     : ConvertTimeClockByStaffData
        '
        ' Description : This function creates a new PrintData variable and stores the Print Section in it
        '======================================================================================================

        Dim ThisGroup As clGroups.clPayGroup
        Dim pdThis As clPrintData
        Dim secThis As clPrintData.SectionDetail
        Dim Counter As Integer

        pdThis = New clPrintData

        ' Every section built below uses the pay group in force on StartDate.
        ThisGroup = _comodFiles.Groups.GetPayGroupAt(StartDate)

        ' A named staff member is built directly through BuildPayRoster, with no termination or
        ' department check; otherwise each staff entry is filtered and built through
        ' BuildTimeClockSectionDetail.
        If SingleStaffMember <> "" Then

            secThis = BuildPayRoster(ThisGroup, stfUse, useRoster, StartDate, useClock, SingleStaffMember, ShowSurnameLast)
            FormatTimeClockByStaffPrintSection(secThis, TwoPagesWide)
            pdThis.Sections.Add(secThis)

        Else

            For Counter = 0 To stfUse.Count - 1

                ' Staff terminated before StartDate get no section, and of those left only staff
                ' accepted by InDepartment for the given Department are printed.
                If Not WasTerminatedBefore(stfUse.Item(Counter), StartDate) Then

                    If _comodMain.InDepartment(stfUse.Item(Counter).Code, Department) = True Then

                        secThis = BuildTimeClockSectionDetail(ThisGroup, stfUse, useRoster, StartDate, useClock, stfUse.Item(Counter).Code, ShowSurnameLast)
                        FormatTimeClockByStaffPrintSection(secThis, TwoPagesWide)
                        pdThis.Sections.Add(secThis)

                    End If

                End If

            Next

        End If

        ' If no staff member passes the filters, the returned print data holds no sections.
        ConvertTimeClockByStaffData = pdThis

    End Function

    ''' <summary>
    ''' Appends its section to pdThis rather than returning one, so the caller owns the print data
    ''' and may add further sections to it.
    ''' </summary>
    Private Sub BuildFortnightlyRosterSection(ByVal frmOwner As Form, ByVal strReference As String, ByVal payGroup As clGroups.clPayGroup, ByVal UseBaseTimesheet As Boolean, ByVal stfUse As clStaff, ByVal ShowSurnameLast As Boolean, ByVal UpliftPercent As Single, ByVal StartDate As Date, ByVal BaseTimesheet As clSubmitted, ByVal useRoster As clRoster, ByRef pdThis As clPrintData, Optional ByVal Department As String = "")

        Dim PayMinutes() As Single
        Dim TotalDay() As Single
        Dim TotWage As Single
        Dim GrandTotal As Single
        Dim Counter As Integer
        Dim CountHead As Integer
        Dim CountEve As Integer
        Dim CountDay As Integer
        Dim CountCell As Integer
        Dim CountTotal As Integer
        Dim CountColumn As Integer
        Dim shftThis As clSubmitted
        Dim ctAward As ObsaTo.Core.CustomisedAward
        Dim secThis As clPrintData.SectionDetail
        Dim rowDay As clPrintData.RowDetail
        Dim rowTotal As clPrintData.RowDetail
        Dim rowHead As clPrintData.HeadingRowDetail

        shftThis = New clSubmitted
        ' Columns must be set up from the pay group before days are filled, since the later wage
        ' totals are worked out against shftThis.Columns.
        InitialiseColumns2(shftThis, payGroup)

        ' Loops over days 0 to 13 for a fortnightly roster or 0 to 6 for a weekly one, filling
        ' each day of the timesheet from the roster.
        For Counter = 0 To CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))
            shftThis.UpdateDay(stfUse, New List(Of String), StartDate, Counter, useRoster, Nothing, Nothing, True, ShowSurnameLast, True, Nothing)
        Next

        ctAward = UseCustomisedAward(shftThis, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward)

        ' The base timesheet is passed only when UseBaseTimesheet is set, otherwise Nothing; the
        ' fortnightly-timesheet setting is passed negated.
        shftThis.AllocateAllPaidShiftsToPayMinutes(frmOwner, strReference, stfUse, StartDate, True, Nothing, useRoster, CType(IIf(UseBaseTimesheet, BaseTimesheet, Nothing), modSubmitted.EightFourTwoWeekBaseTS), True, Not _comodFiles.GarviDex.FortnightlyTimesheet, ctAward, False)

        ' The title covers StartDate through the last day, 6 or 13 days later; a non-empty
        ' Department is put in front of it.
        If Department = "" Then
            secThis = pdThis.Sections.Add(LookupString(246126) & Format(StartDate, LookupString(218742)) & LookupString(63582) & Format(StartDate.AddDays(CDbl(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))), LookupString(226154)), CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 10, 20)), 20)
        Else
            secThis = pdThis.Sections.Add(Department & LookupString(246154) & Format(StartDate, LookupString(218742)) & LookupString(63582) & Format(StartDate.AddDays(CDbl(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))), LookupString(226154)), CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 10, 20)), 20)
        End If

        ' The heading row holds a label cell, one cell per day and a final total heading, matching
        ' the cell layout of every data row below.
        rowHead = New clPrintData.HeadingRowDetail(40, modPrint.enumTextAlignment.MiddleCentre, 14, FontStyle.Bold, False)
        rowHead.Cells.AddText("Days:", enumTextAlignment.MiddleLeft, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)

        For CountHead = 0 To CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))

            If Not _comodFiles.GarviDex.FortnightlyRoster Then
                ' A weekly roster has room for a longer date label, e.g. "Mon 03/06".
                rowHead.Cells.AddText(Format(StartDate.AddDays(CountHead), "ddd dd/MM"), enumTextAlignment.MiddleLeft, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            Else
                rowHead.Cells.AddText(Format(StartDate.AddDays(CountHead), LookupString(246070)), enumTextAlignment.MiddleLeft, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            End If

        Next

        rowHead.Cells.AddText(LookupString(181262), enumTextAlignment.MiddleLeft, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
        secThis.HeadingRows.Add(rowHead)

        ' TotalDay always has 14 slots (0 to 13), so the same array serves both roster lengths; it
        ' collects daily sums across all staff.
        ReDim TotalDay(13)

        For CountEve = 0 To shftThis.Rows.Count - 1

            If _comodMain.InDepartment(shftThis.Rows.Item(CountEve).StaffCode, Department) = True Then

                TotWage = 0
                ' Reset for each staff member; despite the name, it holds each day's wage as
                ' returned by TotalWage.
                ReDim PayMinutes(13)

                For CountDay = 0 To CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))

                    PayMinutes(CountDay) = shftThis.Rows.Item(CountEve).Days(CountDay).TotalWage(Department, shftThis.Columns, ctAward, True)
                    ' The uplift is added on top of the day's wage; for example, 200 with
                    ' UpliftPercent 10 becomes 200 + 20 = 220.
                    PayMinutes(CountDay) += PayMinutes(CountDay) * (UpliftPercent / 100)
                    TotWage += PayMinutes(CountDay)
                    TotalDay(CountDay) += PayMinutes(CountDay)

                Next

                ' Staff whose uplifted total is exactly zero get no row, though their daily
                ' amounts have already gone into TotalDay.
                If TotWage <> 0 Then

                    rowDay = New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
                    rowDay.Cells.AddText(_comodMain.StaffName(stfUse, True, ShowSurnameLast, shftThis.Rows.Item(CountEve).StaffCode, False, False, "", False), enumTextAlignment.MiddleLeft, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)

                    For CountCell = 0 To CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))

                        ' Zero days print as blank cells rather than 0.00, so each row keeps the
                        ' same number of cells.
                        If PayMinutes(CountCell) <> 0 Then
                            rowDay.Cells.AddText(Format(PayMinutes(CountCell), "#,##0.00"), enumTextAlignment.MiddleLeft, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
                        Else
                            rowDay.Cells.AddText("", enumTextAlignment.MiddleLeft, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
                        End If

                    Next

                    rowDay.Cells.AddText(Format(TotWage, "#,##0.00"), enumTextAlignment.MiddleLeft, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)

                    secThis.Rows.Add(rowDay)

                End If

            End If

        Next

        rowTotal = New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
        rowTotal.Cells.AddText("Totals:", enumTextAlignment.MiddleLeft, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)

        GrandTotal = 0

        ' As in the staff rows, every day gets a cell, blank when its total is zero, so the totals
        ' line up under the day columns.
        For CountTotal = 0 To CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))

            'Only insert a cell if there was an entereed value
            If TotalDay(CountTotal) <> 0 Then
                rowTotal.Cells.AddText(Format(TotalDay(CountTotal), "#,##0.00"), enumTextAlignment.MiddleLeft, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            Else
                rowTotal.Cells.AddText("", enumTextAlignment.MiddleLeft, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)
            End If

            ' The grand total is the sum of the daily totals, not of the printed staff totals.
            GrandTotal += TotalDay(CountTotal)

        Next

        'Add the total wage
        rowTotal.Cells.AddText(Format(GrandTotal, "#,##0.00"), enumTextAlignment.MiddleLeft, clPrintData.enumBorders.None, clPrintData.enumBorders.None, False, Nothing)

        secThis.Rows.Add(rowTotal)

        ' Column 0 holds staff names in bold; a fortnightly roster uses font size 10 rather than
        ' 14 to fit twice the columns.
        secThis.ApplyColumnStyle(0, enumTextAlignment.MiddleLeft, CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 10, 14)), FontStyle.Bold, clPrintData.enumBorders.None)

        ' Day columns are 1 to 14 or 1 to 7, each with a left border separating it from its
        ' neighbour.
        For CountColumn = 1 To CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 14, 7))
            secThis.ApplyColumnStyle(CountColumn, enumTextAlignment.MiddleRight, CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 10, 14)), FontStyle.Regular, clPrintData.enumBorders.LEFT)
        Next

        ' The final column, 15 or 8, is the per-row total and is shown in bold.
        secThis.ApplyColumnStyle(CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 15, 8)), enumTextAlignment.MiddleRight, CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 10, 14)), FontStyle.Bold, clPrintData.enumBorders.LEFT)
        ' The totals row is the last row added, so Rows.Count - 1 picks it out for bold styling.
        secThis.ApplyRowStyle(secThis.Rows.Count - 1, enumTextAlignment.MiddleRight, CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 10, 14)), FontStyle.Bold, clPrintData.enumBorders.LEFT)

    End Sub

#End Region

End Module
End Namespace
