' Builds the printable timesheet section for a pay group: a heading row, then for each staff entry
' shown on the timesheet a main row from GetTimesheetRowDetail, followed by extra rows for paid
' role splits and rostered public holiday hours. BuildPayGroupSection walks staff rows, days and
' splits. The first split or holiday found for a staff member fills the last three cells of that
' member's main row. Each later one is passed to BuildPaidSplitRow or BuildPublicHolidayRow, which
' return a padded row, or Nothing when the hours round to zero. All rows share one layout: two
' leading cells, one cell per non-leave submitted column, then role, hours and date.
Namespace WelroDex
Partial Public Module modConvertToPrintableData

#Region "Timesheet"

    ''' <summary>
    ''' Returns the finished section; the rows follow staff order, and each member's extra split and
    ''' holiday rows come directly after that member's main row.
    ''' </summary>
    Private Function BuildPayGroupSection(ByVal payGroup As clGroups.clPayGroup, _
                                          ByVal staff As clStaff, _
                                          ByVal PrintDate As Date, _
                                          ByVal submittedData As clSubmitted, _
                                          ByVal sectionTitle As String, _
                                          ByVal groupName As String, _
                                          ByVal staffActive As Boolean, _
                                          ByVal HideStaffOnLeave As Boolean, _
                                          ByVal showLeaveBalances As Boolean, _
                                          ByVal LeaveBalanceStartDate As String, _
                                          ByVal HideStaffNotOnTimesheets As Boolean, _
                                          ByVal ShowRosterPatternID As Boolean, _
                                          ByVal ShowLastModified As Boolean, _
                                          ByVal includeAllStaff As Boolean, _
                                          ByVal DisplayRosteredAllowances As Boolean, _
                                          ByVal FlagLeave As Boolean) As clPrintData.SectionDetail
        Dim section As New clPrintData.SectionDetail(sectionTitle, 10, 28, 100, False)
        Dim headingRow As New clPrintData.HeadingRowDetail(40, modPrint.enumTextAlignment.MiddleCentre, 14, FontStyle.Bold, False)
        Dim runningHours As Single
        Dim sectionGroup As clGroups.clGroup
        Dim groupIndex As Integer
        Dim columnCount As Integer
        Dim hours As Single
        Dim printableHours As String
        Dim isPrinted As Boolean
        Dim roleType As String
        Dim roleIndex As Integer
        Dim roleNames As List(Of String)
        Dim mainRowIndex As Integer

        ' These two leading heading cells match the two blank cells that the helper rows start
        ' with.
        headingRow.Cells.AddText(StringResources2.StringTable.GetMessageText(245464))
        headingRow.Cells.AddText(StringResources2.StringTable.GetMessageText(25432))

        ' add the columns shown on the timesheet to the heading
        For Each col As clSubmitted.clColumn In submittedData.Columns
            ' A column is left out of the heading only when it is both DoNotFeedToPayroll and
            ' ShowOnTimesheet; leave columns are never shown.
            If Not (col.DoNotFeedToPayroll AndAlso col.ShowOnTimesheet) Then
                If Not col.isLeave Then
                    headingRow.Cells.AddText(col.Name)
                End If
            End If
        Next

        ' These three headings sit over the role, hours and date cells written at positions
        ' 2+columnCount to 4+columnCount.
        headingRow.Cells.AddText(StringResources2.StringTable.GetMessageText(245866))
        headingRow.Cells.AddText(StringResources2.StringTable.GetMessageText(217854))
        headingRow.Cells.AddText(StringResources2.StringTable.GetMessageText(131624))
        section.HeadingRows.Add(headingRow)

        ' Starts at zero once per section and is passed into every GetTimesheetRowDetail call.
        runningHours = 0

        ' The bound comes from StaffEntryCount, but the loop indexes submittedData.Rows, so Rows
        ' must hold at least that many entries.
        For rowIndex As Integer = 0 To StaffEntryCount(staff) - 1
            If IsShownOnTimesheet(staff, submittedData.Rows(rowIndex).StaffCode, includeAllStaff) Then
                FindStaffIndex(staff, submittedData.Rows(rowIndex).StaffCode, True)
                ' groupName is reassigned for each staff row from that member's own pay group.
                groupName = GetPayGroupName(staff, submittedData.Rows(rowIndex).StaffCode)
                sectionGroup = Nothing
                ' IndexOfGroup gives -1 when the name isn't in this pay group; sectionGroup then
                ' stays Nothing and this member's role splits are skipped.
                groupIndex = payGroup.IndexOfGroup(groupName)
                If groupIndex <> -1 Then
                    sectionGroup = payGroup.Groups(groupIndex)
                End If

                ' Taken before the Add, so it is the index of the row about to be added, and later
                ' cell writes hit this row even after extra rows are appended.
                mainRowIndex = section.Rows.Count
                section.Rows.Add(GetTimesheetRowDetail(payGroup, staff, PrintDate, submittedData, rowIndex, runningHours, HideStaffOnLeave, sectionGroup, showLeaveBalances, HideStaffNotOnTimesheets, ShowRosterPatternID, ShowLastModified, FlagLeave))

                ' count the columns that are not leave
                columnCount = 0
                For Each col As clSubmitted.clColumn In submittedData.Columns
                    If Not col.isLeave Then
                        columnCount += 1
                    End If
                Next

                ' Reset for each staff member; isPrinted records whether the main row's last three
                ' cells are already filled.
                hours = 0
                printableHours = ""
                isPrinted = False

                For dayIndex As Integer = 0 To submittedData.Rows(rowIndex).Days.Count() - 1
                    For splitIndex As Integer = 0 To submittedData.Rows(rowIndex).Days(dayIndex).PaidSplits.Count - 1
                        roleType = submittedData.Rows(rowIndex).Days(dayIndex).PaidSplits(splitIndex).RoleType

                        ' Splits with an empty role type add nothing.
                        If roleType <> "" Then
                            If groupIndex <> -1 Then
                                roleIndex = FindRoleIndex(payGroup, roleType, sectionGroup.Name)

                                ' Only the first split or holiday for a member goes into the main
                                ' row; the rest become rows of their own.
                                If isPrinted Then
                                    ' further splits get a row of their own
                                    Dim splitRow As clPrintData.RowDetail = BuildPaidSplitRow(payGroup, submittedData, rowIndex, sectionGroup, roleType, dayIndex, splitIndex, columnCount, roleIndex)
                                    If splitRow IsNot Nothing Then
                                        section.Rows.Add(splitRow)
                                    End If
                                Else
                                    ' Minutes become hours rounded to two places; for example 450
                                    ' minutes gives 7.5 and 125 minutes gives 2.0833, rounded to
                                    ' 2.08.
                                    hours = CSng(Math.Round(GetRoleMinutes(submittedData.Rows(rowIndex).Days(dayIndex), roleType, CBool(payGroup.Roles(roleIndex).InOT)) / 60, 2))
                                    If hours <> 0 Then
                                        printableHours = Format(hours, StringResources2.StringTable.GetMessageText(134282))
                                    End If

                                    ' With columnCount 3, the role, hours and date go into cells
                                    ' 5, 6 and 7.
                                    section.Rows(mainRowIndex).Cells(2 + columnCount).Body.Text = submittedData.Rows(rowIndex).Days(dayIndex).PaidSplits(splitIndex).RoleType
                                    section.Rows(mainRowIndex).Cells(2 + columnCount + 1).Body.Text = printableHours
                                    ' The date is the timesheet start date plus dayIndex days,
                                    ' turned to text by CStr, so it follows the current culture.
                                    section.Rows(mainRowIndex).Cells(2 + columnCount + 2).Body.Text = CStr(submittedData.TimeSheetStartDate.AddDays(dayIndex))
                                    isPrinted = True
                                End If
                            End If
                        End If
                    Next

                    ' add rostered public holidays worked (if any)
                    If PeriodCount(submittedData.DayPHParts(dayIndex)) > 0 Then
                        roleNames = New List(Of String)
                        ' The list is rebuilt each day and holds the names of the roles marked
                        ' IsWorked, which limits which holiday minutes are totalled.
                        For roleNum As Integer = 0 To payGroup.Roles.Count - 1
                            If payGroup.Roles(roleNum).IsWorked Then
                                roleNames.Add(payGroup.Roles(roleNum).Name)
                            End If
                        Next

                        hours = CSng(Math.Round(submittedData.Rows(rowIndex).Days(dayIndex).TotalPHMinutes(roleNames, True) / 60, 2))
                        If hours <> 0 Then
                            printableHours = Format(hours, StringResources2.StringTable.GetMessageText(134282))
                        End If

                        ' A holiday on a day before any split was printed takes the main row's
                        ' last three cells, with the fixed holiday label as the role.
                        If Not isPrinted Then
                            section.Rows(mainRowIndex).Cells(2 + columnCount).Body.Text = StringResources2.StringTable.GetMessageText(145264)
                            section.Rows(mainRowIndex).Cells(2 + columnCount + 1).Body.Text = printableHours
                            section.Rows(mainRowIndex).Cells(2 + columnCount + 2).Body.Text = CStr(submittedData.TimeSheetStartDate.AddDays(dayIndex))
                            isPrinted = True
                        Else
                            ' The helper works out the hours again itself and returns Nothing when
                            ' they round to zero, so no empty row is added.
                            Dim phRow As clPrintData.RowDetail = BuildPublicHolidayRow(payGroup, submittedData, rowIndex, sectionGroup, dayIndex, columnCount, roleNames)
                            If phRow IsNot Nothing Then
                                section.Rows.Add(phRow)
                            End If
                        End If
                    End If
                Next
            End If
        Next

        Return section
    End Function

    ''' <summary>
    ''' Builds one extra row for rostered public holiday hours on a day, laid out under the same
    ''' headings as the main rows.
    ''' </summary>
    Private Function BuildPublicHolidayRow(ByVal payGroup As clGroups.clPayGroup, _
                                           ByVal submittedData As clSubmitted, _
                                           ByVal rowIndex As Integer, _
                                           ByVal sectionGroup As clGroups.clGroup, _
                                           ByVal dayIndex As Integer, _
                                           ByVal columnCount As Integer, _
                                           ByVal roleNames As List(Of String)) As clPrintData.RowDetail
        Dim row As New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
        Dim hours As Single = 0
        Dim printableHours As String = ""

        hours = CSng(Math.Round(submittedData.Rows(rowIndex).Days(dayIndex).TotalPHMinutes(roleNames, True) / 60, 2))

        ' Returning Nothing for zero hours lets the caller skip the row.
        If hours <> 0 Then
            ' Two blanks plus one per counted column push the holiday label, hours and date under
            ' the role, hours and date headings.
            row.Cells.AddText("")
            row.Cells.AddText("")
            For i As Integer = 1 To columnCount
                row.Cells.AddText("")
            Next
            printableHours &= Format(hours, StringResources2.StringTable.GetMessageText(134282))
            row.Cells.AddText(StringResources2.StringTable.GetMessageText(145264))
            row.Cells.AddText(printableHours)
            row.Cells.AddText(CStr(submittedData.TimeSheetStartDate.AddDays(dayIndex)))
        Else
            row = Nothing
        End If

        Return row
    End Function

    ''' <summary>
    ''' Builds one extra row for a paid split after the member's first, using that split's role type
    ''' and the role's InOT flag to total its minutes.
    ''' </summary>
    Private Function BuildPaidSplitRow(ByVal payGroup As clGroups.clPayGroup, _
                                       ByVal submittedData As clSubmitted, _
                                       ByVal rowIndex As Integer, _
                                       ByVal sectionGroup As clGroups.clGroup, _
                                       ByVal roleType As String, _
                                       ByVal dayIndex As Integer, _
                                       ByVal splitIndex As Integer, _
                                       ByVal columnCount As Integer, _
                                       ByVal roleIndex As Integer) As clPrintData.RowDetail
        Dim row As New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
        Dim hours As Single = 0
        Dim printableHours As String = ""

        ' roleIndex must point into payGroup.Roles; its InOT flag decides how GetRoleMinutes
        ' counts the minutes.
        hours = CSng(Math.Round(GetRoleMinutes(submittedData.Rows(rowIndex).Days(dayIndex), roleType, CBool(payGroup.Roles(roleIndex).InOT)) / 60, 2))

        ' Zero hours give Nothing, and the caller then adds no row for this split.
        If hours <> 0 Then
            row.Cells.AddText("")
            row.Cells.AddText("")
            For i As Integer = 1 To columnCount
                row.Cells.AddText("")
            Next
            printableHours &= Format(hours, StringResources2.StringTable.GetMessageText(134282))
            ' The role type is read again from the split itself rather than taken from the
            ' roleType argument.
            row.Cells.AddText(submittedData.Rows(rowIndex).Days(dayIndex).PaidSplits(splitIndex).RoleType)
            row.Cells.AddText(printableHours)
            row.Cells.AddText(CStr(submittedData.TimeSheetStartDate.AddDays(dayIndex)))
        Else
            row = Nothing
        End If

        Return row
    End Function

#End Region

End Module
End Namespace
