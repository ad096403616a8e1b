' Builds leave-hour reports from submitted timesheets and writes per-site payroll import text
' files. The getLeave and getLeaveInOT methods read each clSubmittedItem's Sheet rows and convert
' column minutes into hours for each day of a 7- or 14-day period. They store the result as
' sections in outExceptionReport, which each of them replaces on entry. WriteFile and
' WriteFileAPI2 first reject staff who share an external payroll code, then walk every row and
' column, resolve a pay code and a rate, and append text for each paid item; leave columns go
' through FormatLeaveRows so their dates are included. The API2 variants take their settings,
' staff and pay group from parameters, and the file writers return errors through outError instead
' of message boxes.
Imports System.Xml.Serialization
Imports ObsaTo

Namespace WelroDex
''' <summary>
''' Holds report state between calls: a caller runs one of the get methods and then reads
''' outExceptionReport, and after getLeaveInOT or getLeaveInOTAPI2 it can also read periodStartDate.
''' </summary>
Public Class clExportAttache
    ''' <summary>
    ''' Report built by the most recent get call; each of the four get methods assigns a new
    ''' clPrintData first, so sections never carry over from an earlier call.
    ''' </summary>
    Public outExceptionReport As New clPrintData
    ''' <summary>
    ''' Start of the period for the last site processed by getLeaveInOT or getLeaveInOTAPI2;
    ''' assigning Nothing gives Date.MinValue until one of them runs.
    ''' </summary>
    Public periodStartDate As Date = Nothing

    ''' <summary>
    ''' Builds one section per submitted item. Its heading holds message 29224, "Surname", one date
    ''' for each period day and "Total"; then, for each name in newColumns, it adds one row per
    ''' staff member with hours plus a bold total row. empDetails is read by the same index c1 as
    ''' newSubCols, so it must hold at least as many entries.
    ''' </summary>
    Public Function getLeave(ByVal newSubCols As List(Of clSubmittedItem), ByVal empDetails As List(Of clStaff), ByVal newColumns As List(Of String), ByVal LocOpts As clLocOpts) As Boolean
        outExceptionReport = New clPrintData
        For c1 As Integer = 0 To newSubCols.Count - 1
            ' The section is added to the report at the end only if some row made it in, so a site
            ' with no leave hours leaves no empty section.
            Dim sect As New clPrintData.SectionDetail("Site: " & newSubCols(c1).FullSiteName, 20, 28, 100, False)
            Dim hr As New clPrintData.HeadingRowDetail(40, enumTextAlignment.MiddleCentre, 14, FontStyle.Bold, False)
            hr.Cells.AddText(StringTable.StringTable.GetMessageText(29224), CType(-1, enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing)
            hr.Cells.AddText("Surname", CType(-1, enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing)
            'now do date cells
            For c0 = 0 To If(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6)
                ' The height is set inside the loop, so the heading ends up 60 high rather than
                ' the 40 given to the constructor; the loop runs 7 times, or 14 for fortnightly
                ' sheets.
                hr.Height = 60
                ' Day c0 of the period is StartDate plus c0 days: day 0 is the start date itself
                ' and day 6 is six days later, shown as short day name, day number and month.
                Dim thisDate As Date = newSubCols(c1).StartDate.AddDays(c0)
                hr.Cells.AddText(thisDate.ToString("ddd d-MMM"), CType(-1, enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing)
            Next
            hr.Cells.AddText("Total", CType(-1, enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing)
            sect.HeadingRows.Add(hr)
            ' The staff list for this site is taken from empDetails by position, not looked up by
            ' site.
            Dim stf As clStaff = empDetails(c1)
            'now add the rows for each leave type
            For Each s In newColumns
                ' Per-day totals for one leave type: an upper bound of 6 or 13 gives 7 or 14
                ' slots, matching the day loops. A fresh array is declared for each leave type, so
                ' totals never mix types.
                Dim colTotal(If(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6)) As Single
                ' Every sheet row gets a RowDetail, but the row is added to the section only when
                ' its total hours are above zero.
                For Each row As clSubmitted.clRow In newSubCols(c1).Sheet.Rows
                    Dim r As New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
                    ' IndexOf with True matches the row's StaffCode in the staff list; -1 means no
                    ' match, and the raw staff code is then printed in the name cell instead.
                    Dim sIndex As Integer = stf.IndexOf(row.StaffCode, True)
                    If sIndex <> -1 Then
                        'we found the staff member
                        r.Cells.AddText(stf(sIndex).FullName(Not LocOpts.ShowSurnameLast, False, False, False), CType(-1, enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing)
                    Else
                        r.Cells.AddText(row.StaffCode, CType(-1, enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing) 'added for iHR
                    End If
                    ' The second cell holds the leave type name, under the heading cell labelled
                    ' "Surname".
                    r.Cells.AddText(s, CType(-1, enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing) 'added for iHR
                    'now do hours cells
                    Dim total As Single = 0
                    For d = 0 To If(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6)
                        ' Position of this leave type in the sheet's columns; it is looked up on
                        ' every day although it does not change within the row.
                        Dim thiscol As Integer = newSubCols(c1).Sheet.Columns.IndexOf(s)
                        Dim colMins As Single = 0
                        ' Minutes divided by 60 give hours: 450 minutes becomes 7.5 and is shown
                        ' as "7.50", while a zero day shows an empty cell rather than "0.00".
                        colMins = row.TotalColumnMinutes(thiscol, "", d) / 60
                        r.Cells.AddText(If(colMins = 0, "", Format(colMins, "0.00")), CType(-1, enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing)
                        ' The row total re-reads TotalColumnMinutes instead of reusing colMins, so
                        ' it adds the same per-day values that the cells show.
                        total += row.TotalColumnMinutes(thiscol, "", d) / 60
                        Dim sp As Single
                        ' colMins is turned into text and parsed back into sp; if the parse fails,
                        ' sp stays 0 and the day total is left unchanged.
                        Single.TryParse(colMins, sp)
                        colTotal(d) += sp
                    Next
                    'row total
                    r.Cells.AddText(Format(total, "0.00"), CType(-1, enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing)
                    ' Rows whose hours sum to zero or less are dropped, for example a staff member
                    ' with no hours of this leave type.
                    If total > 0 Then
                        sect.Rows.Add(r)
                    End If

                Next
                'the person loop is done for this leave type
                'add total line if needed
                If sect.Rows.Count > 0 Then
                    ' sect.Rows also counts rows from leave types already processed for this site,
                    ' so passing that check does not mean the current type had rows; the t > 0
                    ' test below is what stops a zero-hour type from getting a total row.
                    Dim t As Single = 0
                    For c = 0 To colTotal.Count - 1
                        t += colTotal(c)
                    Next
                    If t > 0 Then
                        ' The total row holds a "Total" label, an empty leave-type cell, one cell
                        ' per day and a grand total, in bold; because rows are appended in order,
                        ' it follows the staff rows of its own leave type.
                        Dim r As New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12, FontStyle.Bold)
                        r.Cells.AddText("Total", CType(-1, enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing)
                        r.Cells.AddText("", CType(-1, enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing)
                        Dim sectTot As Single = 0
                        For c = 0 To If(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6)
                            ' Only positive day totals are printed and counted; zero or negative
                            ' days show an empty cell and are left out of sectTot. For example,
                            ' days of 8, -2 and 4 give the cells "8.00", "" and "4.00" and a total
                            ' of "12.00".
                            If colTotal(c) <> 0 AndAlso colTotal(c) > 0 Then
                                r.Cells.AddText(Format(colTotal(c), "0.00"), CType(-1, enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing)
                                sectTot += colTotal(c)
                            Else
                                r.Cells.AddText("", CType(-1, enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing)
                            End If
                        Next
                        r.Cells.AddText(Format(sectTot, "0.00"), CType(-1, enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing)
                        sect.Rows.Add(r)
                        'now the row is added to the section we can release the memory we used
                        colTotal = Nothing
                    End If
                End If
            Next
            If sect.Rows.Count > 0 Then outExceptionReport.Sections.Add(sect)
        Next

        ' Always True; nothing in the loops reports a failure through the return value.
        Return True
    End Function

    ''' <summary>
    ''' Produces the same report as getLeave, but the fortnight setting comes from SiteGarviDex and
    ''' the staff come from each sheet's own Staff list, so no parallel staff list is needed.
    ''' </summary>
    Public Function getLeaveAPI2(ByVal SiteGarviDex As Core.GarviDexSettings, ByVal newSubCols As List(Of clSubmittedItem), ByVal newColumns As List(Of String), ByVal LocOpts As Core.LoginSettings) As Boolean
        outExceptionReport = New clPrintData
        For c1 As Integer = 0 To newSubCols.Count - 1
            Dim sect As New clPrintData.SectionDetail("Site: " & newSubCols(c1).FullSiteName, 20, 28, 100, False)
            Dim hr As New clPrintData.HeadingRowDetail(40, enumTextAlignment.MiddleCentre, 14, FontStyle.Bold, False)
            hr.Cells.AddText(StringTable.StringTable.GetMessageText(29224), CType(-1, enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing)
            hr.Cells.AddText("Surname", CType(-1, enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing)
            'now do date cells
            For c0 = 0 To If(SiteGarviDex.FortnightlyTimesheet, 13, 6)
                hr.Height = 60
                Dim thisDate As Date = newSubCols(c1).StartDate.AddDays(c0)
                hr.Cells.AddText(thisDate.ToString("ddd d-MMM"), CType(-1, enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing)
            Next
            hr.Cells.AddText("Total", CType(-1, enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing)
            sect.HeadingRows.Add(hr)
            ' Staff come from the sheet itself, so each site is matched against its own list, with
            ' no parallel list to keep in step.
            Dim stf As clStaff = newSubCols(c1).Sheet.Staff
            'now add the rows for each leave type
            For Each s In newColumns
                Dim colTotal(If(SiteGarviDex.FortnightlyTimesheet, 13, 6)) As Single
                For Each row As clSubmitted.clRow In newSubCols(c1).Sheet.Rows
                    Dim r As New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
                    Dim sIndex As Integer = stf.IndexOf(row.StaffCode, True)
                    If sIndex <> -1 Then
                        'we found the staff member
                        Dim bob = stf(sIndex).FirstName & " " & stf(sIndex).Surname
                        If Not LocOpts.ShowSurnameLast Then bob = stf(sIndex).Surname & ", " & stf(sIndex).FirstName
                        r.Cells.AddText(bob, CType(-1, enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing)
                    Else
                        r.Cells.AddText(row.StaffCode, CType(-1, enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing) 'added for iHR
                    End If
                    r.Cells.AddText(s, CType(-1, enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing) 'added for iHR
                    'now do hours cells
                    Dim total As Single = 0
                    For d = 0 To If(SiteGarviDex.FortnightlyTimesheet, 13, 6)
                        Dim thiscol As Integer = newSubCols(c1).Sheet.Columns.IndexOf(s)
                        Dim colMins As Single = 0
                        colMins = row.TotalColumnMinutes(thiscol, "", d) / 60
                        r.Cells.AddText(If(colMins = 0, "", Format(colMins, "0.00")), CType(-1, enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing)
                        total += row.TotalColumnMinutes(thiscol, "", d) / 60
                        Dim sp As Single
                        ' As in getLeave, the day's hours pass through text before being added to
                        ' colTotal.
                        Single.TryParse(colMins, sp)
                        colTotal(d) += sp
                    Next
                    'row total
                    r.Cells.AddText(Format(total, "0.00"), CType(-1, enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing)
                    If total > 0 Then
                        sect.Rows.Add(r)
                    End If

                Next
                'the person loop is done for this leave type
                'add total line if needed
                If sect.Rows.Count > 0 Then
                    Dim t As Single = 0
                    For c = 0 To colTotal.Count - 1
                        t += colTotal(c)
                    Next
                    If t > 0 Then
                        Dim r As New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12, FontStyle.Bold)
                        r.Cells.AddText("Total", CType(-1, enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing)
                        r.Cells.AddText("", CType(-1, enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing)
                        Dim sectTot As Single = 0
                        For c = 0 To If(SiteGarviDex.FortnightlyTimesheet, 13, 6)
                            If colTotal(c) <> 0 AndAlso colTotal(c) > 0 Then
                                r.Cells.AddText(Format(colTotal(c), "0.00"), CType(-1, enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing)
                                sectTot += colTotal(c)
                            Else
                                r.Cells.AddText("", CType(-1, enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing)
                            End If
                        Next
                        r.Cells.AddText(Format(sectTot, "0.00"), CType(-1, enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing)
                        sect.Rows.Add(r)
                        'now the row is added to the section we can release the memory we used
                        colTotal = Nothing
                    End If
                End If
            Next
            ' Sites with no qualifying rows are left out of the report.
            If sect.Rows.Count > 0 Then outExceptionReport.Sections.Add(sect)
        Next

        Return True
    End Function

    ''' <summary>
    ''' Builds one section per site for the single column named by message 135776, listing every
    ''' staff code with its hours per day and a total, then prunes empty rows and sections. It
    ''' returns False as soon as a site's sheet lacks that column, leaving outExceptionReport with
    ''' only the sections built before that site and skipping the pruning.
    ''' </summary>
    Public Function getLeaveInOT(ByVal newSubCols As List(Of clSubmittedItem)) As Boolean
        outExceptionReport = New clPrintData
        For c1 As Integer = 0 To newSubCols.Count - 1
            Dim colIndex As Integer = newSubCols(c1).Sheet.Columns.IndexOf(StringTable.StringTable.GetMessageText(135776))
            If colIndex <> -1 Then
                ' periodStartDate is overwritten for each site, so after the loop it holds the
                ' start of the last site processed.
                periodStartDate = newSubCols(c1).StartDate
                ' The section title joins message 181276, the period's last day (start plus 6 or
                ' 13 days) and the site name.
                Dim sect As New clPrintData.SectionDetail(StringTable.StringTable.GetMessageText(181276) & periodStartDate.AddDays(If(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6)).ToString("ddd d-MMM") & " " & newSubCols(c1).FullSiteName, 15, 28, 100, False)
                Dim hr As New clPrintData.HeadingRowDetail(40, enumTextAlignment.MiddleCentre, 14, FontStyle.Bold, False)
                hr.Cells.AddText(StringTable.StringTable.GetMessageText(29224), CType(-1, enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing)
                'now do date cells
                For c0 = 0 To If(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6)
                    hr.Height = 40
                    Dim thisDate As Date = periodStartDate.AddDays(c0)
                    hr.Cells.AddText(thisDate.ToString("ddd d-MMM"), CType(-1, enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing)
                Next
                hr.Cells.AddText("Total", CType(-1, enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing)
                sect.HeadingRows.Add(hr)
                For Each row As clSubmitted.clRow In newSubCols(c1).Sheet.Rows
                    Dim r As New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
                    ' Rows show the raw staff code; no staff list lookup happens here.
                    r.Cells.AddText(row.StaffCode, CType(-1, enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing)
                    'now do hours cells
                    Dim total As Single = 0
                    For d = 0 To If(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6)
                        ' The hours value becomes text through Visual Basic's implicit conversion,
                        ' so its format follows the current culture and is not fixed to two
                        ' decimals.
                        Dim s1 As String = row.TotalColumnMinutes(colIndex, "", d) / 60
                        ' Cells whose text equals message 5324 are blanked; the emptiness test
                        ' further down counts only cells that are exactly "".
                        If s1 = StringTable.StringTable.GetMessageText(5324) Then s1 = ""
                        r.Cells.AddText(s1, CType(-1, enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing)
                        total += row.TotalColumnMinutes(colIndex, "", d) / 60
                    Next
                    ' The Single total is converted to text for the last cell.
                    r.Cells.AddText(total, CType(-1, enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing)
                    ' Unlike getLeave, every row is added here; rows with no hours are removed
                    ' afterwards by the sweep below.
                    sect.Rows.Add(r)
                Next
                outExceptionReport.Sections.Add(sect)
            Else
                'no such col
                Return False
            End If
        Next
        'how do we find empty sections and get rid of them
        Dim empties As New List(Of clPrintData.RowDetail)
        ' A row counts as empty when every cell from index 1 to Count - 2 is blank, which covers
        ' the day cells between the staff code at index 0 and the total at the end. With 9 cells
        ' in weekly mode, j runs from 1 to 7.
        For i = 0 To outExceptionReport.Sections.Count - 1
            For Each r In outExceptionReport.Sections(i).Rows
                Dim f As Boolean = True
                For j = 1 To r.Cells.Count - 2
                    If r.Cells(j).Body.Text <> "" Then
                        f = False
                    End If
                Next
                If f Then empties.Add(r)
            Next
        Next
        ' Empty rows are gathered first and removed afterwards, because removing from Rows while
        ' its For Each runs would throw. Each row is removed from every section, and Remove simply
        ' returns False where the row is absent.
        For Each r In empties
            For Each s In outExceptionReport.Sections
                s.Rows.Remove(r)
            Next
        Next
        'now remove empty sections
        Dim emptySects As New List(Of clPrintData.SectionDetail)
        ' The same two-step removal is used for sections left without rows.
        For Each s In outExceptionReport.Sections
            If s.Rows.Count < 1 Then emptySects.Add(s)
        Next
        For Each s In emptySects
            outExceptionReport.Sections.Remove(s)
        Next
        ' Reaching this point means every site had the column.
        Return True
    End Function

    ''' <summary>
    ''' Same as getLeaveInOT, with the fortnight setting taken from SiteGarviDex.
    ''' </summary>
    Public Function getLeaveInOTAPI2(ByVal SiteGarviDex As Core.GarviDexSettings, ByVal newSubCols As List(Of clSubmittedItem)) As Boolean
        outExceptionReport = New clPrintData
        For c1 As Integer = 0 To newSubCols.Count - 1
            Dim colIndex As Integer = newSubCols(c1).Sheet.Columns.IndexOf(StringTable.StringTable.GetMessageText(135776))
            If colIndex <> -1 Then
                periodStartDate = newSubCols(c1).StartDate
                Dim sect As New clPrintData.SectionDetail(StringTable.StringTable.GetMessageText(181276) & periodStartDate.AddDays(If(SiteGarviDex.FortnightlyTimesheet, 13, 6)).ToString("ddd d-MMM") & " " & newSubCols(c1).FullSiteName, 15, 28, 100, False)
                Dim hr As New clPrintData.HeadingRowDetail(40, enumTextAlignment.MiddleCentre, 14, FontStyle.Bold, False)
                hr.Cells.AddText(StringTable.StringTable.GetMessageText(29224), CType(-1, enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing)
                'now do date cells
                For c0 = 0 To If(SiteGarviDex.FortnightlyTimesheet, 13, 6)
                    hr.Height = 40
                    Dim thisDate As Date = periodStartDate.AddDays(c0)
                    hr.Cells.AddText(thisDate.ToString("ddd d-MMM"), CType(-1, enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing)
                Next
                hr.Cells.AddText("Total", CType(-1, enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing)
                sect.HeadingRows.Add(hr)
                For Each row As clSubmitted.clRow In newSubCols(c1).Sheet.Rows
                    Dim r As New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
                    r.Cells.AddText(row.StaffCode, CType(-1, enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing)
                    'now do hours cells
                    Dim total As Single = 0
                    For d = 0 To If(SiteGarviDex.FortnightlyTimesheet, 13, 6)
                        Dim s1 As String = row.TotalColumnMinutes(colIndex, "", d) / 60
                        If s1 = StringTable.StringTable.GetMessageText(5324) Then s1 = ""
                        r.Cells.AddText(s1, CType(-1, enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing)
                        total += row.TotalColumnMinutes(colIndex, "", d) / 60
                    Next
                    r.Cells.AddText(total, CType(-1, enumTextAlignment), CType(-1, clPrintData.enumBorders), CType(-1, clPrintData.enumBorders), False, Nothing)
                    sect.Rows.Add(r)
                Next
                outExceptionReport.Sections.Add(sect)
            Else
                'no such col
                Return False
            End If
        Next
        'how do we find empty sections and get rid of them
        Dim empties As New List(Of clPrintData.RowDetail)
        For i = 0 To outExceptionReport.Sections.Count - 1
            For Each r In outExceptionReport.Sections(i).Rows
                Dim f As Boolean = True
                For j = 1 To r.Cells.Count - 2
                    If r.Cells(j).Body.Text <> "" Then
                        f = False
                    End If
                Next
                If f Then empties.Add(r)
            Next
        Next
        For Each r In empties
            For Each s In outExceptionReport.Sections
                s.Rows.Remove(r)
            Next
        Next
        'now remove empty sections
        Dim emptySects As New List(Of clPrintData.SectionDetail)
        For Each s In outExceptionReport.Sections
            If s.Rows.Count < 1 Then emptySects.Add(s)
        Next
        For Each s In emptySects
            outExceptionReport.Sections.Remove(s)
        Next
        Return True
    End Function

    ''' <summary>
    ''' Validates staff codes and mappings for one site, then builds the import text and writes it
    ''' to a fixed file name in ToDirectory. Every failure shows a message box on Form and returns
    ''' False. Nothing is written unless the duplicate, mapping and code checks all pass and the
    ''' user does not cancel an overwrite.
    ''' </summary>
    Public Function WriteFile(ByVal Form As System.Windows.Forms.Form, ByVal RunningParallel As Boolean, ByVal FullSiteName As String, ByVal SiteName As String, ByVal SepPayrollForMainSite As String, ByVal stfUse As clStaff, ByVal PayGroupBatch As String, ByVal ToDirectory As String, ByVal EndDate As Date, ByVal IsWeekly As Boolean, ByVal useSubmit As clSubmitted, ByVal LocationCode As String, ByVal OverwriteWithoutPrompt As Boolean, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal siteCustomisedAward As Core.CustomisedAward) As Boolean
        'check for staff sharing an external payroll code at the same site
        Dim duplicateStaff As String = ""
        ' For each staff member with a non-blank trimmed external code, looks for another
        ' non-terminated staff member with the same code. A match counts when both share the same
        ' first site, or when either has no sites. Exit For stops after the first match, so each
        ' staff member is named at most once, and two active staff sharing a code are both listed.
        For i As Integer = 0 To stfUse.Count - 1
            Dim extCode As String = stfUse(i).ExternalPayrollCode.Trim()
            If extCode <> "" Then
                For j As Integer = 0 To stfUse.Count - 1
                    If j <> i AndAlso Not stfUse(j).IsTerminated AndAlso stfUse(j).ExternalPayrollCode.Trim() = extCode Then
                        If stfUse(i).Sites.Count <> 0 AndAlso stfUse(j).Sites.Count <> 0 Then
                            If stfUse(i).Sites(0) = stfUse(j).Sites(0) Then
                                If duplicateStaff <> "" Then duplicateStaff &= StringTable.StringTable.GetMessageText(4824)
                                duplicateStaff &= stfUse(i).FullName(False, False, False, False)
                                Exit For
                            End If
                        Else
                            If duplicateStaff <> "" Then duplicateStaff &= StringTable.StringTable.GetMessageText(4824)
                            duplicateStaff &= stfUse(i).FullName(False, False, False, False)
                            Exit For
                        End If
                    End If
                Next
            End If
        Next
        If duplicateStaff <> "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Form, StringTable.StringTable.GetMessageText(135650) & FullSiteName & StringTable.StringTable.GetMessageText(126680) & duplicateStaff, MsgBoxStyle.OkOnly, Nothing)
            Return False
        End If

        ' Uses the pay group in force at the period start, which is EndDate minus 6 days for
        ' weekly or 13 for fortnightly; an EndDate on the 14th of a month gives the 8th when
        ' weekly or the 1st when fortnightly.
        Dim payGroup As clGroups.clPayGroup = _comodFiles.Groups.At(EndDate.AddDays(If(IsWeekly, -6, -13)))
        Dim missingCodes As String = ""
        Dim fileText As String = ""
        Dim missingMappings As String = ""
        For rowIndex As Integer = 0 To useSubmit.Rows.Count - 1
            Dim staffIndex As Integer = stfUse.IndexOf(useSubmit.Rows(rowIndex).StaffCode, True)
            ' Rows whose staff code is unknown, or whose staff member is hidden from the
            ' timesheet, are skipped without any warning.
            If staffIndex <> -1 AndAlso Not stfUse(staffIndex).DoNotShowOnTimesheet Then
                Dim grp As clGroups.clGroup = _comodMain.GetPayGroup(stfUse, useSubmit.Rows(rowIndex).StaffCode, payGroup)
                ' Staff without a pay group produce no lines and no error.
                If grp IsNot Nothing Then
                    For colNo As Integer = 0 To useSubmit.Columns.Count - 1
                        Dim col As clSubmitted.clColumn = useSubmit.Columns(colNo)
                        Dim groupColIndex As Integer = payGroup.IndexOfColumn(col.Name)
                        Dim multiplier As Single = 0
                        ' multiplier stays 0 when the column is not in the pay group, so the next
                        ' test excludes it along with hidden and not-for-payroll columns.
                        If groupColIndex <> -1 Then multiplier = AwardUtilsv2_0.modAPIAwardv2_0.GetMultiplier(payGroup.Columns(groupColIndex), siteCustomisedAward)
                        If multiplier <> 0 AndAlso col.ShowOnTimesheet AndAlso Not col.DoNotFeedToPayroll Then
                            Dim minutes As Integer = CInt(useSubmit.Rows(rowIndex).GetSplitColumnMinutes(colNo))
                            ' Adjustments are in hours: 450 split minutes plus an adjustment of
                            ' 0.5 gives 480 minutes. CInt rounds halves to the nearest even
                            ' number.
                            minutes = CInt(minutes + useSubmit.Rows(rowIndex).Adjustments(colNo) * 60)
                            ' Negative totals still pass this test, so a net negative adjustment
                            ' is written as negative hours.
                            If minutes <> 0 Then
                                ' The name is appended once for each qualifying column, so one
                                ' staff member can appear several times in the message.
                                If stfUse(staffIndex).ExternalPayrollCode.Trim() = "" Then
                                    'staff without an external payroll code
                                    If missingCodes <> "" Then missingCodes &= StringTable.StringTable.GetMessageText(4824)
                                    missingCodes &= stfUse(staffIndex).FullName(False, False, False, False)
                                Else
                                    Dim staffSpecific As Boolean = False
                                    ' A blank trimmed result means there is no mapping; when
                                    ' staffSpecific is True, the missing-mapping entry also names
                                    ' the staff member.
                                    Dim payCode As String = _comodDBMappings.GetDBMapping(payGroup, RunningParallel, PayGroupBatch, SiteName, SepPayrollForMainSite, stfUse(staffIndex), Mappings, grp.Name, col.NameOrAlias(), staffSpecific).Trim()
                                    If payCode = "" Then
                                        'no mapping for this column
                                        missingMappings &= grp.Name & StringTable.StringTable.GetMessageText(24932) & col.NameOrAlias() & StringTable.StringTable.GetMessageText(127560) & IIf(staffSpecific, StringTable.StringTable.GetMessageText(126568) & stfUse(staffIndex).FullName(False, False, False, False), "") & StringTable.StringTable.GetMessageText(16844) & StringTable.StringTable.GetMessageText(4824)
                                    Else
                                        Dim rate As Single = 0
                                        ' A fixed rate of -1 means none. Otherwise, alt-rate
                                        ' columns use the submission's alternate wage rate for the
                                        ' column's base, and other columns use its normal wage
                                        ' rate; either falls back to the staff member's base
                                        ' hourly rate at Now when it is 0.
                                        Dim fixedRate As Single = AwardUtilsv2_0.modAPIAwardv2_0.GetFixedRate(payGroup.Columns(groupColIndex), siteCustomisedAward)
                                        If fixedRate <> -1 Then
                                            rate = fixedRate
                                        ElseIf payGroup.Columns(groupColIndex).UseAltRate Then
                                            rate = useSubmit.GetAltWageRate(useSubmit.Rows(rowIndex).StaffCode, payGroup.Columns(groupColIndex).NameOrAltBaseRate())
                                            If rate = 0 Then rate = stfUse(staffIndex).GetBaseHourlyRate(Now, False, "", "")
                                        Else
                                            rate = useSubmit.GetWageRate(useSubmit.Rows(rowIndex).StaffCode)
                                            If rate = 0 Then rate = stfUse(staffIndex).GetBaseHourlyRate(Now, False, "", "")
                                        End If
                                        ' The loaded and multiplied rate is rounded to 4 decimals,
                                        ' with halves rounding away from zero.
                                        rate = CSng(Math.Round(_comodMain.GetHourlyRateLoadedAndMultiplied(rate, multiplier, grp.CasLoad, col.NoCasLoad), 4, MidpointRounding.AwayFromZero))
                                        Dim rateText As String = ""
                                        ' The rate goes into the file only for alt-rate or
                                        ' fixed-rate columns, or when Mappings.UpdateRatesInXero
                                        ' is set; otherwise rateText stays empty and the rate
                                        ' field is left blank.
                                        If payGroup.Columns(groupColIndex).UseAltRate OrElse fixedRate <> -1 Then
                                            rateText = CStr(rate)
                                        ElseIf Mappings.UpdateRatesInXero Then
                                            rateText = CStr(rate)
                                        End If
                                        ' Leave columns go to FormatLeaveRows, which adds the
                                        ' leave dates; the 4824 separator appended after them
                                        ' marks where their text ends.
                                        If payGroup.Columns(groupColIndex).IsLeave Then
                                            'leave is written with its dates
                                            Dim leaveRows As String = FormatLeaveRows(useSubmit.Rows(rowIndex), EndDate, colNo, IsWeekly, stfUse(staffIndex).ExternalPayrollCode.Trim(), payGroup.Columns(groupColIndex).UseAltRate OrElse fixedRate <> -1, rateText, payCode, minutes, LocationCode)
                                            If leaveRows <> "" Then fileText &= leaveRows & StringTable.StringTable.GetMessageText(4824)
                                        Else
                                            ' The pay type follows the same alt-or-fixed rule as
                                            ' rateText, and the prefix checks below can replace
                                            ' it.
                                            Dim payType As String = CStr(IIf(payGroup.Columns(groupColIndex).UseAltRate OrElse fixedRate <> -1, StringTable.StringTable.GetMessageText(135802), StringTable.StringTable.GetMessageText(12132)))
                                            ' Substring(2) drops the first two characters, so each
                                            ' prefix is treated as two characters long. The second
                                            ' check runs on the already shortened code, so both
                                            ' prefixes can be stripped in turn, and the second pay
                                            ' type then wins.
                                            If payCode.StartsWith(StringTable.StringTable.GetMessageText(133054)) Then
                                                payType = StringTable.StringTable.GetMessageText(67422)
                                                payCode = payCode.Substring(2)
                                            End If
                                            If payCode.StartsWith(StringTable.StringTable.GetMessageText(133062)) Then
                                                payType = StringTable.StringTable.GetMessageText(23586)
                                                payCode = payCode.Substring(2)
                                            End If
                                            ' Hours are minutes / 60 rounded to two decimals with
                                            ' halves away from zero: 455 minutes gives 7.58 and
                                            ' 480 gives 8. Unlike leave rows, no 4824 separator is
                                            ' appended after this text.
                                            fileText &= StringTable.StringTable.GetMessageText(135808) & LocationCode & StringTable.StringTable.GetMessageText(21468) & stfUse(staffIndex).ExternalPayrollCode.Trim() & StringTable.StringTable.GetMessageText(134476) & payType & StringTable.StringTable.GetMessageText(21468) & payCode & StringTable.StringTable.GetMessageText(21468) & CStr(Math.Round(minutes / 60, 2, MidpointRounding.AwayFromZero)) & StringTable.StringTable.GetMessageText(134360) & rateText & StringTable.StringTable.GetMessageText(135818)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        ' Clearing col has no effect on the next iteration, which assigns it
                        ' again.
                        col = Nothing
                    Next
                End If
            End If
        Next

        ' Mapping problems are reported before missing codes, so when both exist only the mapping
        ' message shows before the method returns False.
        If missingMappings <> "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Form, StringTable.StringTable.GetMessageText(135856) & missingMappings, MsgBoxStyle.OkOnly, Nothing)
            Return False
        End If
        If missingCodes <> "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Form, StringTable.StringTable.GetMessageText(136022) & FullSiteName & StringTable.StringTable.GetMessageText(136088) & missingCodes, MsgBoxStyle.OkOnly, Nothing)
            Return False
        End If

        Dim folder As String = ToDirectory
        ' ToDirectory must not be empty, because Substring(Length - 1) needs at least one
        ' character; the separator is appended only when it is not already the last character.
        If folder.Substring(folder.Length - 1) <> StringTable.StringTable.GetMessageText(17466) Then folder &= StringTable.StringTable.GetMessageText(17466)
        Dim fileName As String = folder & StringTable.StringTable.GetMessageText(136178)
        ' An existing file triggers a prompt only when OverwriteWithoutPrompt is False, and Cancel
        ' returns with nothing written; otherwise the file is replaced without asking.
        If Not OverwriteWithoutPrompt AndAlso My.Computer.FileSystem.FileExists(fileName) Then
            If MessageDialogs.MessageBoxCompat.ShowMessage(Form, StringTable.StringTable.GetMessageText(136204) & fileName & StringTable.StringTable.GetMessageText(130576), MsgBoxStyle.OkCancel Or MsgBoxStyle.Exclamation Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Cancel Then
                Return False
            End If
        End If
        Try
            ' Passing False for append replaces any existing content, and ASCII encoding turns
            ' characters outside the ASCII range into question marks.
            My.Computer.FileSystem.WriteAllText(fileName, fileText, False, System.Text.Encoding.ASCII)
        Catch ex As Exception
            MessageDialogs.MessageBoxCompat.ShowMessage(Form, StringTable.StringTable.GetMessageText(136244) & FullSiteName & StringTable.StringTable.GetMessageText(129348) & ex.Message, MsgBoxStyle.OkOnly, Nothing)
            Return False
        End Try
        ' The success message is shown only in prompting mode.
        If Not OverwriteWithoutPrompt Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Form, StringTable.StringTable.GetMessageText(136312) & fileName & StringTable.StringTable.GetMessageText(34868), MsgBoxStyle.OkOnly, Nothing)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Performs WriteFile's checks and text building without any UI: errors go to outError, and the
    ''' written file's name is recorded in Files. Staff, pay group, mappings and rate inputs come
    ''' from the Core parameters instead of shared module state, and an existing file is overwritten
    ''' without a prompt.
    ''' </summary>
    Public Function WriteFileAPI2(ByRef Files As SortedList(Of String, String), ByRef outError As String, ByVal RunningParallel As Boolean, ByVal SiteGarviDex As Core.GarviDexSettings, ByVal SiteUserSettings As Core.UserSettings, ByVal SiteMappings As Core.Mappings, ByVal SitePayDetails As Core.PayDetails, ByVal SitePayGroup As Core.PayGroup, ByVal siteCustomisedAward As Core.CustomisedAward, ByVal FullSiteName As String, ByVal SiteName As String, ByVal SepPayrollForMainSite As String, ByVal stfUse As Core.StaffList, ByVal PayGroupBatch As String, ByVal ToDirectory As String, ByVal EndDate As Date, ByVal IsWeekly As Boolean, ByVal useSubmit As clSubmitted, ByVal LocationCode As String, ByVal IsForWebAppCentral As Boolean) As Boolean
        'check for staff sharing an external payroll code at the same site
        Dim duplicateStaff As String = ""
        ' isBureau and isXero only change how staff names are built for messages.
        Dim isBureau As Boolean = SiteGarviDex.CentralisedPayrollBureau AndAlso SiteGarviDex.ThisLocationIsPayrollBureau
        Dim isXero As Boolean = SiteGarviDex.PayrollFormat = Core.PayrollFormat.XERO_API OrElse SiteGarviDex.PayrollFormat = Core.PayrollFormat.XERO_WEB_AUTH_ONCE
        For i As Integer = 0 To stfUse.Items.Count - 1
            Dim extCode As String = stfUse.Items(i).ExternalPayrollCode.Trim()
            If extCode <> "" Then
                For j As Integer = 0 To stfUse.Items.Count - 1
                    If j <> i AndAlso Not StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.IsTerminated(stfUse.Items(j)) AndAlso stfUse.Items(j).ExternalPayrollCode.Trim() = extCode Then
                        If stfUse.Items(i).Sites.Count <> 0 AndAlso stfUse.Items(j).Sites.Count <> 0 Then
                            If stfUse.Items(i).Sites(0) = stfUse.Items(j).Sites(0) Then
                                If duplicateStaff <> "" Then duplicateStaff &= StringTable.StringTable.GetMessageText(4824)
                                duplicateStaff &= StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(SiteName, stfUse.Items(i), False, False, isXero, isBureau, False, False, False, False)
                                Exit For
                            End If
                        Else
                            If duplicateStaff <> "" Then duplicateStaff &= StringTable.StringTable.GetMessageText(4824)
                            ' In the no-sites branch the name is built with False in the position
                            ' that isXero takes in the other calls.
                            duplicateStaff &= StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(SiteName, stfUse.Items(i), False, False, False, isBureau, False, False, False, False)
                            Exit For
                        End If
                    End If
                Next
            End If
        Next
        If duplicateStaff <> "" Then
            outError = StringTable.StringTable.GetMessageText(135650) & FullSiteName & StringTable.StringTable.GetMessageText(126680) & duplicateStaff
            Return False
        End If

        Dim missingCodes As String = ""
        Dim fileText As String = ""
        Dim missingMappings As String = ""
        For rowIndex As Integer = 0 To useSubmit.Rows.Count - 1
            Dim staffIndex As Integer = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(stfUse, useSubmit.Rows(rowIndex).StaffCode, True)
            ' HideOnTimesheet plays the part of DoNotShowOnTimesheet in WriteFile; unknown or
            ' hidden staff are skipped silently.
            If staffIndex <> -1 AndAlso Not stfUse.Items(staffIndex).HideOnTimesheet Then
                ' The group comes from the staff item checked against SitePayGroup; unlike
                ' WriteFile, there is no lookup by period date.
                Dim grp As Core.Group = StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetPayGroup(stfUse.Items(staffIndex), SitePayGroup)
                ' The name is built once per row and reused in both the missing-code and the
                ' missing-mapping messages.
                Dim staffName As String = StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(SiteName, stfUse.Items(staffIndex), False, False, isXero, isBureau, False, False, False, False)
                If grp IsNot Nothing Then
                    For colNo As Integer = 0 To useSubmit.Columns.Count - 1
                        Dim col As clSubmitted.clColumn = useSubmit.Columns(colNo)
                        ' The pay group column is found by the submitted column's Name, while the
                        ' mapping lookup below uses NameOrAlias.
                        Dim groupColIndex As Integer = PayGroupUtilsv2_0.modAPIPayGroupv2_0.IndexOfColumn(SitePayGroup, col.Name)
                        Dim multiplier As Single = 0
                        If groupColIndex <> -1 Then multiplier = AwardUtilsv2_0.modAPIAwardv2_0.GetMultiplier(SitePayGroup.Columns(groupColIndex), siteCustomisedAward)
                        If multiplier <> 0 AndAlso col.ShowOnTimesheet AndAlso Not col.DoNotFeedToPayroll Then
                            Dim minutes As Integer = CInt(useSubmit.Rows(rowIndex).GetSplitColumnMinutes(colNo))
                            minutes = CInt(minutes + useSubmit.Rows(rowIndex).Adjustments(colNo) * 60)
                            If minutes <> 0 Then
                                If stfUse.Items(staffIndex).ExternalPayrollCode.Trim() = "" Then
                                    'staff without an external payroll code
                                    If missingCodes <> "" Then missingCodes &= StringTable.StringTable.GetMessageText(4824)
                                    missingCodes &= staffName
                                Else
                                    Dim staffSpecific As Boolean = False
                                    Dim payCode As String = _comodDBMappings.GetDBMapping(SiteGarviDex, SitePayGroup, PayGroupBatch, SiteName, RunningParallel, SepPayrollForMainSite, stfUse.Items(staffIndex), SiteMappings, grp.Name, col.NameOrAlias(), staffSpecific).Trim()
                                    If payCode = "" Then
                                        'no mapping for this column
                                        missingMappings &= grp.Name & StringTable.StringTable.GetMessageText(24932) & col.NameOrAlias() & StringTable.StringTable.GetMessageText(127560) & If(staffSpecific, StringTable.StringTable.GetMessageText(126568) & staffName, "") & StringTable.StringTable.GetMessageText(181342)
                                    Else
                                        ' The settings are converted to the old format for every
                                        ' paid column, because GetBaseRate takes the old-format
                                        ' settings and column.
                                        Dim oldSettings As clGarviDexSettings = GarviDexSettingsUtilsv2_0.modAPIGarviDexSettingsv2_0.ConvertToOldGarviDexFormat(SiteGarviDex, SiteUserSettings.Departments)
                                        ' One GetBaseRate call replaces WriteFile's fixed,
                                        ' alternate and wage-rate chain; fixedRate is read
                                        ' afterwards only to choose rateText and the pay type.
                                        Dim rate As Single = AwardUtilsv2_0.modAPIAwardv2_0.GetBaseRate(PayGroupUtilsv2_0.modAPIPayGroupv2_0.ConvertToOldColumnFormat(SitePayGroup.Columns(groupColIndex)), siteCustomisedAward, SitePayDetails, oldSettings, stfUse.Items(staffIndex), Now, False)
                                        rate = CSng(Math.Round(_comodMain.GetHourlyRateLoadedAndMultiplied(rate, multiplier, grp.CasLoad, col.NoCasLoad), 4, MidpointRounding.AwayFromZero))
                                        Dim rateText As String = ""
                                        Dim fixedRate As Single = AwardUtilsv2_0.modAPIAwardv2_0.GetFixedRate(SitePayGroup.Columns(groupColIndex), siteCustomisedAward)
                                        If SitePayGroup.Columns(groupColIndex).UseAltRate OrElse fixedRate <> -1 Then
                                            rateText = CStr(rate)
                                        ElseIf SiteGarviDex.PayrollFormat = Core.PayrollFormat.ATTACHE_BI AndAlso SiteUserSettings.DB.RateTreatment = 0 Then
                                            rateText = CStr(rate)
                                        End If
                                        If SitePayGroup.Columns(groupColIndex).IsLeave Then
                                            'leave is written with its dates
                                            Dim leaveRows As String = FormatLeaveRows(useSubmit.Rows(rowIndex), EndDate, colNo, IsWeekly, stfUse.Items(staffIndex).ExternalPayrollCode.Trim(), SitePayGroup.Columns(groupColIndex).UseAltRate OrElse fixedRate <> -1, rateText, payCode, minutes, LocationCode)
                                            If leaveRows <> "" Then fileText &= leaveRows & StringTable.StringTable.GetMessageText(4824)
                                        Else
                                            Dim payType As String = If(SitePayGroup.Columns(groupColIndex).UseAltRate OrElse fixedRate <> -1, StringTable.StringTable.GetMessageText(135802), StringTable.StringTable.GetMessageText(12132))
                                            If payCode.StartsWith(StringTable.StringTable.GetMessageText(133054)) Then
                                                payType = StringTable.StringTable.GetMessageText(67422)
                                                payCode = payCode.Substring(2)
                                            End If
                                            If payCode.StartsWith(StringTable.StringTable.GetMessageText(133062)) Then
                                                payType = StringTable.StringTable.GetMessageText(23586)
                                                payCode = payCode.Substring(2)
                                            End If
                                            fileText &= StringTable.StringTable.GetMessageText(135808) & LocationCode & StringTable.StringTable.GetMessageText(21468) & stfUse.Items(staffIndex).ExternalPayrollCode.Trim() & StringTable.StringTable.GetMessageText(134476) & payType & StringTable.StringTable.GetMessageText(21468) & payCode & StringTable.StringTable.GetMessageText(21468) & CStr(Math.Round(minutes / 60, 2, MidpointRounding.AwayFromZero)) & StringTable.StringTable.GetMessageText(134360) & rateText & StringTable.StringTable.GetMessageText(135818)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        col = Nothing
                    Next
                End If
            End If
        Next

        ' outError holds only the message of the first failing check, with mappings checked before
        ' codes.
        If missingMappings <> "" Then
            outError = StringTable.StringTable.GetMessageText(135856) & missingMappings
            Return False
        End If
        If missingCodes <> "" Then
            outError = StringTable.StringTable.GetMessageText(136022) & FullSiteName & StringTable.StringTable.GetMessageText(136088) & missingCodes
            Return False
        End If

        Dim folder As String = ToDirectory
        If folder.Substring(folder.Length - 1) <> StringTable.StringTable.GetMessageText(17466) Then folder &= StringTable.StringTable.GetMessageText(17466)
        Dim filePrefix As String = ""
        ' When IsForWebAppCentral is set, the site name, with spaces replaced by the message 25222
        ' text and one more of that text added, prefixes the file name, so files for differently
        ' named sites do not collide.
        If IsForWebAppCentral Then filePrefix = FullSiteName.Replace(" ", StringTable.StringTable.GetMessageText(25222)) & StringTable.StringTable.GetMessageText(25222)
        Dim fileName As String = filePrefix & StringTable.StringTable.GetMessageText(136178)
        Try
            ' The file is written to folder & fileName, but Files records ToDirectory as passed,
            ' without the appended separator.
            My.Computer.FileSystem.WriteAllText(folder & fileName, fileText, False, System.Text.Encoding.ASCII)
            ' Only the first write under a given name is recorded; a later write of the same name
            ' replaces the file on disk but keeps the earlier entry.
            If Not Files.ContainsKey(fileName) Then Files.Add(fileName, ToDirectory)
        Catch ex As Exception
            outError = StringTable.StringTable.GetMessageText(136244) & FullSiteName & StringTable.StringTable.GetMessageText(129348) & ex.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Builds import text for one leave column of one row: a single line spanning the dates when
    ''' the days with minutes form one unbroken run, otherwise one line per day. Lines are joined
    ''' with the message 4824 text, with none after the last line, which the caller adds.
    ''' </summary>
    Private Function FormatLeaveRows(ByVal row As clSubmitted.clRow, ByVal endDate As Date, ByVal colIndex As Integer, ByVal isWeekly As Boolean, ByVal empCode As String, ByVal useRate As Boolean, ByVal rate As String, ByVal payCode As String, ByVal totalMins As Integer, ByVal locationCode As String) As String
        ' The period start is derived the same way as in WriteFile: endDate minus 6 days when
        ' weekly or 13 otherwise.
        Dim startDate As Date = endDate.AddDays(CDbl(IIf(isWeekly, -6, -13)))
        Dim result As String = ""
        Dim fromDate As String = ""
        Dim toDate As String = ""
        Dim firstDay As Integer = -1
        Dim lastDay As Integer = -1
        Dim extraDays As Integer = -1
        ' dayCount is the last day index, so each loop covers 7 or 14 days, and row.Days must hold
        ' at least that many.
        Dim dayCount As Integer = CInt(IIf(isWeekly, 6, 13))
        'look for a single run of consecutive days with minutes
        For d As Integer = 0 To dayCount
            ' firstDay marks the first day with minutes; any later day with minutes that does not
            ' directly follow lastDay resets firstDay to -1 and stops the loop. extraDays starts
            ' at -1 and grows for each day with minutes, so a run of n days leaves n - 1. Minutes
            ' on days 2, 3 and 4 give firstDay 2 and extraDays 2, while days 1 and 3 break the run
            ' at day 3.
            If row.Days(d).GetSplitColumnMinutes(colIndex, "") > 0 Then
                If firstDay = -1 Then
                    firstDay = d
                ElseIf lastDay <> d - 1 Then
                    firstDay = -1
                    Exit For
                End If
                extraDays += 1
                lastDay = d
            End If
        Next
        ' If no day has minutes, firstDay stays -1 and the per-day branch writes nothing, so the
        ' result is "" and the caller skips it.
        If firstDay <> -1 Then
            'one line covering the whole run
            fromDate = Format(startDate.AddDays(firstDay), StringTable.StringTable.GetMessageText(131112))
            ' toDate is firstDay + extraDays, the last day of the run, so days 2 to 4 give the
            ' start date plus 2 through the start date plus 4.
            toDate = Format(startDate.AddDays(firstDay + extraDays), StringTable.StringTable.GetMessageText(131112))
            ' Hours here come from totalMins, which includes adjustments, whereas the per-day
            ' lines below use only each day's own minutes. Unlike non-leave lines, payCode keeps
            ' any prefix, and the pay type depends only on useRate.
            result = StringTable.StringTable.GetMessageText(135808) & locationCode & StringTable.StringTable.GetMessageText(21468) & empCode & StringTable.StringTable.GetMessageText(134476) & IIf(useRate, StringTable.StringTable.GetMessageText(135802), StringTable.StringTable.GetMessageText(12132)) & StringTable.StringTable.GetMessageText(21468) & payCode & StringTable.StringTable.GetMessageText(21468) & Math.Round(totalMins / 60, 2, MidpointRounding.AwayFromZero) & StringTable.StringTable.GetMessageText(134360) & rate & StringTable.StringTable.GetMessageText(21468) & fromDate & StringTable.StringTable.GetMessageText(21468) & toDate & StringTable.StringTable.GetMessageText(136392)
        Else
            'days are not consecutive so write one line per day
            For d As Integer = 0 To dayCount
                ' Each per-day line uses the same date as both from and to, so minutes on days 1
                ' and 3 give two lines, each carrying its own day's date twice.
                Dim dayMins As Integer = CInt(row.Days(d).GetSplitColumnMinutes(colIndex, ""))
                If dayMins > 0 Then
                    Dim dayDate As String = Format(startDate.AddDays(d), StringTable.StringTable.GetMessageText(131112))
                    result &= IIf(result = "", "", StringTable.StringTable.GetMessageText(4824)) & StringTable.StringTable.GetMessageText(135808) & locationCode & StringTable.StringTable.GetMessageText(21468) & empCode & StringTable.StringTable.GetMessageText(134476) & IIf(useRate, StringTable.StringTable.GetMessageText(135802), StringTable.StringTable.GetMessageText(12132)) & StringTable.StringTable.GetMessageText(21468) & payCode & StringTable.StringTable.GetMessageText(21468) & Math.Round(dayMins / 60, 2, MidpointRounding.AwayFromZero) & StringTable.StringTable.GetMessageText(134360) & rate & StringTable.StringTable.GetMessageText(21468) & dayDate & StringTable.StringTable.GetMessageText(21468) & dayDate & StringTable.StringTable.GetMessageText(136392)
                End If
            Next
        End If
        Return result
    End Function

End Class
End Namespace
