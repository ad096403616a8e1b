' Builds a printable summary of a submitted timesheet's hours per department for one pay period.
' BuildPrintData collects each timesheet row's rounded minutes per department and merges them by
' department title. It then emits one printed row per department, with hours for each column and a
' row total, followed by a row of column totals. All output goes into a single section of the
' returned clPrintData.
Imports C1.C1Report
Imports System.Drawing.Printing
Imports C1.C1Pdf
Imports App.Ui.All_Global.eGlobal_Vars
Imports My.Resources
Imports WelroDex
Imports WelroDex.Extensions
Imports WelroDex._comodLogic

Namespace App.Ui
Partial Friend Class PrintOptionsForm
    Inherits System.Windows.Forms.Form

#Region " Timesheet Rosters & Payroll Rosters (2 staff per page) "


    Private Function BuildPrintData(ByVal Staff1 As clStaff,
                                ByVal WeekEndingDate As Date,
                                ByVal Timesheet As clSubmitted,
                                ByVal ShowEmployeeName As Boolean,
                                ByVal ShowEmployeeNumber As Boolean,
                                ByVal ShowRoundingHours As Boolean,
                                ByVal ShowDayHours As Boolean,
                                ByVal VSpaces As String,
                                ByVal PrintOutEmployee As Boolean,
                                ByVal PrintSupervisor As Boolean,
                                ByVal PrintUnApproved As Boolean) As clPrintData

        Dim PrintBM As New clPrintData

        Dim HeaderSection As clPrintData.SectionDetail
        Dim HeaderRow1 As clPrintData.HeadingRowDetail
        Dim HeadersList As New List(Of String)

        Dim p_Numbers() As Single
        Dim p_Row As clPrintData.RowDetail

        Dim WorkRow As New List(Of DepartmentHours)
        Dim DayMinutes() As Single
        Dim Found As Boolean

        Dim col1 As clSubmitted.clColumn

        Groups.GetPayGroupAt(WeekEndingDate)

        ' The heading shows WeekEndingDate and a second date 13 days later when
        ' FortnightlyTimesheet is set, otherwise 6 days later, so the span covers 14 or 7 days
        ' inclusive.
        HeaderSection = New clPrintData.SectionDetail($"{VSpaces}{GetString(1202)}{WeekEndingDate.ToString(gDateFormat)}{gcTAB}{Format(WeekEndingDate.AddDays(CDbl(IIf(GarviDex.FortnightlyTimesheet, 13, 6))), GetString(1203))}", 20, 28, 100)

        HeaderRow1 = New clPrintData.HeadingRowDetail(40, enumTextAlignment.MiddleCentre, 14, FontStyle.Bold)
        HeaderRow1.Cells.AddText(gCompanyName)

        ' HeadersList gets one name per timesheet column, so its count later matches the length of
        ' each department's Minutes array.
        For Each col1 In Timesheet.Columns
            HeaderRow1.Cells.AddText(col1.NameOrAlias())
            HeadersList.Add(col1.NameOrAlias())
        Next

        HeaderRow1.Cells.AddText($"{GetString(1096)}")
        HeaderSection.HeadingRows.Add(HeaderRow1)

        Dim sep_minutes() As Single
        For r = 0 To Timesheet.Rows.Count - 1
            'No staff name or number included here

            ReDim sep_minutes(13)

            For Each Department As clSubmitted.clsTsMinutes In Timesheet.Rows(r).GetMinutesForTimesheet(Timesheet.Columns, enumJobSplitType.None, False, sep_minutes)
                With Department

                    ' Merges by department title: if an entry with the same title exists, its
                    ' per-column minutes are added to; otherwise a new entry is created. For
                    ' example, two rows giving department A 120 and 60 minutes in column 0 leave
                    ' one entry holding 180.
                    Found = False
                    For r3 = 0 To WorkRow.Count - 1
                        If WorkRow(r3).Title = .Department Then
                            Found = True

                            For c2 = 0 To Timesheet.Columns.Count - 1
                                WorkRow(r3).Minutes(c2) += .GetRoundedMinutesByDay(c2)
                            Next

                        End If
                    Next

                    If Not Found Then
                        ReDim DayMinutes(Timesheet.Columns.Count - 1)

                        For c2 = 0 To Timesheet.Columns.Count - 1
                            DayMinutes(c2) = .GetRoundedMinutesByDay(c2)
                        Next

                        WorkRow.Add(New DepartmentHours(.Department, DayMinutes))
                    End If

                End With
            Next

        Next

        ' One slot per column plus a final slot that accumulates the grand total of all minutes.
        ReDim p_Numbers(HeadersList.Count)

        For r = 0 To (WorkRow.Count - 1)
            p_Row = New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12)

            p_Row.Cells.AddText($"{GetString(1205)}{WorkRow(r).Title}")

            ' WorkRow titles are unique after merging, so this inner loop matches exactly one
            ' entry, the current one.
            For Each Row2 As DepartmentHours In WorkRow
                If Row2.Title = WorkRow(r).Title Then

                    Dim HrsTotal As Single = 0

                    For c3 = 0 To HeadersList.Count - 1 'For Department Total 
                        ' Minutes are converted to hours here, so 180 minutes prints as 3 in the
                        ' gFMTDblTime format.
                        p_Row.Cells.AddText(Format(Row2.Minutes(c3) / 60, gFMTDblTime))
                        HrsTotal += Row2.Minutes(c3)
                        p_Numbers(c3) += Row2.Minutes(c3)
                    Next

                    p_Row.Cells.AddText(Format(HrsTotal / 60, gFMTDblTime))
                    p_Numbers(HeadersList.Count) += HrsTotal
                End If
            Next

            HeaderSection.Rows.Add(p_Row)
        Next

        ' Sorting happens before the totals row is added, so department rows are ordered by their
        ' label and the totals row stays last.
        HeaderSection.SortByColumn(0)

        p_Row = New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12)
        ' An empty first cell leaves the label column blank on the totals row.
        p_Row.Cells.AddText(mNullString)

        For c3 = 0 To p_Numbers.Length - 1
            p_Row.Cells.AddText(Format(p_Numbers(c3) / 60, gFMTDblTime))
        Next

        HeaderSection.Rows.Add(p_Row)

        HeaderSection.ApplyColumnStyle(0, enumTextAlignment.MiddleLeft, 12, FontStyle.Bold)

        PrintBM.Sections.Add(HeaderSection)

        Return PrintBM

    End Function


#End Region


End Class
End Namespace
