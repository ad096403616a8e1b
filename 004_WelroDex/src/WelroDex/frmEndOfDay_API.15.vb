' Builds and previews a printed report of total hours for each collated timesheet row. It also
' exposes per-day state held in mTimesheetAPIv2_0: whether a day is confirmed, saved as
' incomplete, or locked, where each day is addressed as an offset from mtTimesheetStartDate. When
' GarviDex.EndOfDayByDepartment is on, confirmation is tracked per department and rolled up. The
' day as a whole is marked confirmed only once every department returned by GetAllDepartmentNames
' is confirmed. The parameterless members act on the day at miDayIndexBase14, and the report uses
' that same index as the last day it sums.
Imports WelroDex.AwardUtilsv2_0

Namespace WelroDex
Partial Public Class frmEndOfDay_API
    Inherits Form

    Private Sub PrintEndOfDayReport(ByVal sender As Object, ByVal e As EventArgs)

        ' IIf returns Object, so CDate converts the result back to a date. The start date is seven
        ' days before BaseDate once _isInitialized is set, and BaseDate itself otherwise.
        Dim dtStartDate As Date = CDate(IIf(_isInitialized, BaseDate.AddDays(-7), BaseDate))
        ' The end of the range is BaseDate plus _currentDayIndex days. The section title on the
        ' next line is built from the same two dates.
        Dim sDateRange As String = Format(dtStartDate, cDateFormatSingleDigitDay) & " to " & Format(BaseDate.AddDays(_currentDayIndex), cDateFormatSingleDigitDay)
        Dim oData As New clPrintData
        Dim oSection As New clPrintData.SectionDetail(Format(dtStartDate, cDateFormatSingleDigitDay) & " to " & Format(BaseDate.AddDays(_currentDayIndex), cDateFormatSingleDigitDay), 50, 28, 100, False)
        ' Column 0 holds the staff name and is left-aligned. Column 1 holds the hours and is
        ' centred.
        oSection.ApplyColumnStyle(0, modPrint.enumTextAlignment.MiddleLeft, 12, System.Drawing.FontStyle.Regular)
        oSection.ApplyColumnStyle(1, modPrint.enumTextAlignment.MiddleCentre, 12, System.Drawing.FontStyle.Regular)

        Dim oColumnTitles As New clPrintData.HeadingRowDetail(40, modPrint.enumTextAlignment.MiddleCentre, 14, System.Drawing.FontStyle.Bold, False)
        oColumnTitles.Cells.AddText("Paygroup")
        oColumnTitles.Cells.AddText("Total Hours")
        oSection.HeadingRows.Add(oColumnTitles)
        ' This role list is passed, with msDepartmentFilter, to every day's TotalMinutes call. It
        ' decides which minutes count toward a row's hours.
        Dim aoRolesInDayTotal As List(Of String) = GetRolesCountedInWorkedHours(_payGroup, False, True)
        Dim sngTotalHours As Single = 0

        Dim iIndex As Integer

        Dim odDays As Dictionary(Of String, modAPIAwardCollatedRowv2_0.CollatedTimesheetRow) = GetCollatedTimesheetRows(mTimesheetAPIv2_0)

        ' If the dictionary is empty, this is -1, so the loop is skipped and only the total row is
        ' printed, showing 0.00.
        Dim iUBound As Integer = odDays.Keys.Count - 1

        iIndex = 0
        While iIndex <= iUBound
            Dim oRow As modAPIAwardCollatedRowv2_0.CollatedTimesheetRow = odDays.Item(odDays.Keys(iIndex))

            Dim iTotalMinutes As Integer = 0
            Dim iDayIndex As Integer
            Dim iDayIndexUBound As Integer
            ' Days 0 through miDayIndexBase14 are summed inclusively. For example, an index of 3
            ' sums four days, 0 to 3.
            iDayIndexUBound = miDayIndexBase14
            iDayIndex = 0
            While iDayIndex <= iDayIndexUBound
                iTotalMinutes += oRow.Days(iDayIndex).TotalMinutes(aoRolesInDayTotal, msDepartmentFilter, True)
                iDayIndex += 1
            End While
            Dim oRowOutput As New clPrintData.RowDetail(20, modPrint.enumTextAlignment.MiddleCentre, 12, System.Drawing.FontStyle.Regular)
            ' The name is looked up from the row's StaffCode against the current staff list.
            oRowOutput.Cells.AddText(StaffName(Global.App.RosterHelpers.CurrentStaff, True, True, oRow.StaffCode, False, False, "", False))
            ' Minutes become hours rounded to two decimals: 125 minutes gives 2.0833, printed as
            ' 2.08. The grand total adds these rounded values. Three rows of 1 minute each give
            ' 0.02 apiece, so the total shows 0.06, while the 3 minutes together would round to
            ' 0.05.
            Dim sngHours As Single = CSng(Math.Round(iTotalMinutes / 60, 2))
            ' A row with zero hours is still printed, but its hours cell is left blank.
            If sngHours = 0 Then
                oRowOutput.Cells.AddText("")
            Else
                oRowOutput.Cells.AddText(Format(sngHours, "#,##0.00"))
            End If
            oSection.Rows.Add(oRowOutput)
            sngTotalHours += sngHours

            iIndex += 1

        End While
        Dim oTotalRow As New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, System.Drawing.FontStyle.Regular)
        oTotalRow.Cells.AddText("Total Hours")
        oTotalRow.Cells.AddText(Format(sngTotalHours, "#,##0.00"))
        oSection.Rows.Add(oTotalRow)
        oData.Sections.Add(oSection)
        ' Try/Finally disposes the dialog even if ShowDialog throws.
        Dim oReport As New Global.DepartmentPrinting.PrintOptionsForm("Total Hours", "Total Hours", sDateRange, oData, New ObsaTo.Core.CustomisedAward(), False, False, "", Nothing, Nothing, False, "", False, False, False, Nothing, "", False)
        Try
            oReport.ShowDialog(Me)
        Finally
            oReport.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' This forwards to the indexed DayIsConfirmed at miDayIndexBase14, so reads and writes follow
    ''' the same department roll-up rules.
    ''' </summary>
    Protected Property DayIsConfirmed() As Boolean
        Get
            Return DayIsConfirmed(miDayIndexBase14)
        End Get
        Set(ByVal value As Boolean)
            DayIsConfirmed(miDayIndexBase14) = value
        End Set
    End Property

    ''' <summary>
    ''' A day counts as saved incomplete when the bookmark's StaffCode is neither empty nor "0". In
    ''' department mode, one filtered department with such a bookmark makes it True. An empty filter
    ''' gives False. Otherwise only the "" department entry is checked.
    ''' </summary>
    Protected Default ReadOnly Property DayIsSavedAsIncomplete(ByVal DayIndex As Integer) As Boolean
        Get
            Dim dtDate As Date = mtTimesheetStartDate.AddDays(DayIndex)
            If GarviDex.EndOfDayByDepartment Then
                Dim iColDept As Integer
                Dim iDeptUBound As Integer = msDepartmentFilter.Count - 1
                For iColDept = 0 To iDeptUBound
                    Dim sPayrollID As String = mTimesheetAPIv2_0.Days(dtDate).DepartmentInfo(msDepartmentFilter(iColDept)).Bookmark.StaffCode
                    If sPayrollID <> "" Then
                        If sPayrollID <> "0" Then
                            DayIsSavedAsIncomplete = True
                            Exit Property
                        End If
                    End If
                Next iColDept
                DayIsSavedAsIncomplete = False
            Else
                Dim sPayrollID As String = mTimesheetAPIv2_0.Days(dtDate).DepartmentInfo("").Bookmark.StaffCode
                If sPayrollID = "" Then
                    DayIsSavedAsIncomplete = False
                Else
                    If sPayrollID = "0" Then
                        DayIsSavedAsIncomplete = False
                    Else
                        DayIsSavedAsIncomplete = True
                    End If
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' Department is consulted only in department mode. Otherwise the "" entry decides, whatever
    ''' Department is passed.
    ''' </summary>
    Protected Default ReadOnly Property DayIsSavedAsIncomplete(ByVal DayIndex As Integer, ByVal Department As String) As Boolean
        Get
            If GarviDex.EndOfDayByDepartment Then
                Dim sPayrollID As String = mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(DayIndex)).DepartmentInfo(Department).Bookmark.StaffCode
                If sPayrollID = "" Then
                    DayIsSavedAsIncomplete = False
                Else
                    If sPayrollID = "0" Then
                        DayIsSavedAsIncomplete = False
                    Else
                        DayIsSavedAsIncomplete = True
                    End If
                End If
            Else
                Dim sPayrollID As String = mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(DayIndex)).DepartmentInfo("").Bookmark.StaffCode
                If sPayrollID = "" Then
                    DayIsSavedAsIncomplete = False
                Else
                    If sPayrollID = "0" Then
                        DayIsSavedAsIncomplete = False
                    Else
                        DayIsSavedAsIncomplete = True
                    End If
                End If
            End If

        End Get
    End Property

    ''' <summary>
    ''' In department mode, the getter is True only if every filtered department is confirmed, so an
    ''' empty filter yields True. Otherwise it returns the day-level flag.
    ''' </summary>
    Protected Property DayIsConfirmed(ByVal DayIndex As Integer) As Boolean
        Get
            Dim dtDate As Date = mtTimesheetStartDate.AddDays(DayIndex)
            If GarviDex.EndOfDayByDepartment Then
                Dim iColDept As Integer = 0
                Dim iDeptUBound As Integer = msDepartmentFilter.Count - 1
                While iColDept <= iDeptUBound
                    If Not mTimesheetAPIv2_0.Days(dtDate).DepartmentInfo(msDepartmentFilter(iColDept)).IsConfirmed Then
                        Return False
                    End If
                    iColDept += 1
                End While
                Return True
            Else
                Return mTimesheetAPIv2_0.Days(dtDate).IsConfirmed
            End If

        End Get
        Set(ByVal value As Boolean)
            ' Every department in msDepartmentFilter is written first. The day-level flag then
            ' follows the roll-up below.
            Dim dtDate As Date = mtTimesheetStartDate.AddDays(DayIndex)
            If GarviDex.EndOfDayByDepartment Then
                Dim iColDept As Integer
                Dim iDeptUBound As Integer = msDepartmentFilter.Count - 1
                iColDept = 0
                While iColDept <= iDeptUBound

                    mTimesheetAPIv2_0.Days(dtDate).DepartmentInfo(msDepartmentFilter(iColDept)).IsConfirmed = value
                    iColDept += 1
                End While
                ' When confirming, the early Return leaves the day-level flag untouched until all
                ' departments, not just the filtered ones, are confirmed. Unconfirming skips this
                ' check and always clears the day flag.
                If value Then
                    Dim iColPaygroup As Integer
                    Dim asPaygroups As List(Of String) = GarviDex.GetAllDepartmentNames
                    Dim iPaygroupUBounds As Integer = asPaygroups.Count - 1
                    iColPaygroup = 0
                    While iColPaygroup <= iPaygroupUBounds
                        With mTimesheetAPIv2_0.Days(dtDate).DepartmentInfo(asPaygroups(iColPaygroup))
                            If Not .IsConfirmed Then
                                Return
                            End If
                        End With
                        iColPaygroup += 1
                    End While
                End If
                mTimesheetAPIv2_0.Days(dtDate).IsConfirmed = value
            Else
                mTimesheetAPIv2_0.Days(dtDate).IsConfirmed = value

            End If

        End Set
    End Property

    ''' <summary>
    ''' This applies regardless of EndOfDayByDepartment. It writes one department, then applies the
    ''' same roll-up: True reaches the day flag only when all departments are confirmed, while False
    ''' always clears it.
    ''' </summary>
    Protected Property DayIsConfirmedForDepartment(ByVal DayIndex As Integer, _
                                         ByVal Department As String) As Boolean
        Get
            Dim dtDate As Date = mtTimesheetStartDate.AddDays(DayIndex)
            Return mTimesheetAPIv2_0.Days(dtDate).DepartmentInfo(Department).IsConfirmed
        End Get
        Set(ByVal value As Boolean)
            Dim dtDate As Date = mtTimesheetStartDate.AddDays(DayIndex)
            Dim iColDept As Integer
            mTimesheetAPIv2_0.Days(dtDate).DepartmentInfo(Department).IsConfirmed = value
            If value Then
                Dim iPaygroupUBounds As Integer
                Dim asPaygroups As List(Of String) = GarviDex.GetAllDepartmentNames
                iPaygroupUBounds = asPaygroups.Count - 1
                iColDept = 0
                While iColDept <= iPaygroupUBounds
                    If Not mTimesheetAPIv2_0.Days(dtDate).DepartmentInfo(asPaygroups(iColDept)).IsConfirmed Then
                        Return
                    End If
                    iColDept += 1
                End While
            End If
            mTimesheetAPIv2_0.Days(dtDate).IsConfirmed = value

        End Set
    End Property

    ''' <summary>
    ''' Reads the lock flag for the day at miDayIndexBase14 days after mtTimesheetStartDate.
    ''' </summary>
    Private Function IsDayLocked() As Boolean
        Return mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(miDayIndexBase14)).IsLocked
    End Function

    ''' <summary>
    ''' Writes the lock flag for that same day, so it pairs with IsDayLocked.
    ''' </summary>
    Private Sub SetDayLocked(ByVal value As Boolean)
        mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(miDayIndexBase14)).IsLocked = value
    End Sub

End Class
End Namespace
