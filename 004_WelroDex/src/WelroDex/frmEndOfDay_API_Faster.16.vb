' Builds and shows a printable per-staff hours summary, and exposes properties that read and write
' the confirmation, incomplete-save and lock flags on the shared timesheet day objects. Every
' day-based member turns a day index into mtTimesheetStartDate plus that many days, and the
' parameterless members use the current index miDayIndexBase14. When EndOfDayByDepartment is on,
' confirmation is kept per department, and the day-level flag becomes true only once every
' department is confirmed. Otherwise the day-level flag is read and written directly.
Option Strict On
Imports ObsaTo.Core
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Partial Public Class frmEndOfDay_API_Faster
    Inherits Form

    Private Sub PrintEndOfDayReport2(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' With SkipValidation the range starts seven days before BaseDate, otherwise at BaseDate.
        ' IIf evaluates both branches and returns Object, hence the CDate.
        Dim sWeekStart As Date = CDate(IIf(SkipValidation, BaseDate.AddDays(-7), BaseDate))
        ' The end of the period is BaseDate moved by _dayOffset, and the same end date is used in
        ' the section name below.
        Dim sPeriod As String = "Fortnight Commencing " & Format(sWeekStart, "dd/MM/yyyy") & " to " & Format(BaseDate.AddDays(_dayOffset), "dd/MM/yyyy")

        Dim sPrintData As New clPrintData()

        Dim sSect As clPrintData.SectionDetail

        Dim sRowHeading As clPrintData.HeadingRowDetail

        Dim sRow As clPrintData.RowDetail

        sSect = New clPrintData.SectionDetail("Fortnightly_Summary_" & Format(sWeekStart, "dd_MM_yyyy") & " to " & Format(BaseDate.AddDays(_dayOffset), "dd_MM_yyyy"), 50, 28, 100, False)

        sRowHeading = New clPrintData.HeadingRowDetail(40, modPrint.enumTextAlignment.MiddleCentre, 14, FontStyle.Bold, False)
        sRowHeading.Cells.AddText("Fortnightly Summary")
        ' The blank second cell gives the heading the same two columns as the name and hours rows.
        sRowHeading.Cells.AddText("")

        sSect.HeadingRows.Add(sRowHeading)

        ' Only minutes booked under these roles count toward the hours summed below.
        Dim sRolesCountedInWorkedHours As List(Of String) = GetRolesCountedInWorkedHours(_payGroup, False, True)
        Dim sTotalHours As Single = 0

        Dim sCollatedRows As Dictionary(Of String, AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.CollatedTimesheetRow) = AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.GetCollatedTimesheetRows(mTimesheetAPIv2_0)

        For x As Integer = 0 To sCollatedRows.Keys.Count - 1
            Dim sRowData As AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.CollatedTimesheetRow = sCollatedRows(sCollatedRows.Keys(x))
            Dim sTotalMinutes As Integer = 0

            ' The loop is inclusive up to the current day index, so it sums days 0 to
            ' miDayIndexBase14, for example days 0 to 3 when the index is 3, not the whole
            ' fortnight.
            For i As Integer = 0 To miDayIndexBase14
                sTotalMinutes += sRowData.Days(i).TotalMinutes(sRolesCountedInWorkedHours, msDepartmentFilter, True)
            Next

            sRow = New clPrintData.RowDetail(20, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
            sRow.Cells.AddText(StaffName(App.RosterHelpers.CurrentStaff, True, True, sRowData.StaffCode, False, False, "", False))

            ' Converts minutes to hours rounded to two places, for example 450 minutes gives 7.5,
            ' printed as "7.50".
            Dim sHours As Single = CSng(Math.Round(sTotalMinutes / 60, 2))

            ' A row is still added for staff with zero hours, but its hours cell is left blank.
            If sHours <> 0 Then
                sRow.Cells.AddText(Format(sHours, "######0.00"))
            Else
                sRow.Cells.AddText("")
            End If

            sSect.Rows.Add(sRow)
            ' The total adds the already rounded per-staff values, so it can differ slightly from
            ' rounding the summed minutes.
            sTotalHours += sHours
        Next

        Dim sTotalRow As New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
        sTotalRow.Cells.AddText("Weekly Total :")
        sTotalRow.Cells.AddText(Format(sTotalHours, "######0.00"))
        sSect.Rows.Add(sTotalRow)

        ' Column 0 holds names, left-aligned, and column 1 holds hours, centred.
        sSect.ApplyColumnStyle(0, enumTextAlignment.MiddleLeft, 12, FontStyle.Regular, clPrintData.enumBorders.None)
        sSect.ApplyColumnStyle(1, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular, clPrintData.enumBorders.None)

        sPrintData.Sections.Add(sSect)
        ' The options dialog receives the built print data and is disposed when it closes.
        Using sPrintOptions As New DepartmentPrinting.PrintOptionsForm("", "", sPeriod, sPrintData, New CustomisedAward(), False, False, "", Nothing, Nothing, False, "", False, False, False, Nothing, "", False)
            sPrintOptions.ShowDialog(Me)
        End Using
    End Sub

    Protected Property DayIsConfirmed As Boolean
        Get
            Return DayIsConfirmed(miDayIndexBase14)
        End Get
        Set(value As Boolean)
            DayIsConfirmed(miDayIndexBase14) = value
        End Set
    End Property

    ''' <summary>
    ''' In department mode this returns True if any filtered department's bookmark holds a staff
    ''' code, and False for an empty filter. Otherwise it checks the bookmark stored under the empty
    ''' department key.
    ''' </summary>
    Default Protected ReadOnly Property DayIsSavedAsIncomplete(DayIndex As Integer) As Boolean
        Get
            Dim sStaffCode As String
            If GarviDex.EndOfDayByDepartment Then
                For i As Integer = 0 To msDepartmentFilter.Count - 1
                    sStaffCode = mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(DayIndex)).DepartmentInfo(msDepartmentFilter(i)).Bookmark.StaffCode
                    If sStaffCode <> "" Then
                        If sStaffCode <> "" Then Return True
                    End If
                Next
                Return False
            End If

            sStaffCode = mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(DayIndex)).DepartmentInfo("").Bookmark.StaffCode
            If sStaffCode <> "" Then
                If sStaffCode = "" Then Return False
                Return True
            End If
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Outside department mode the Department argument is ignored and the empty-key bookmark is
    ''' checked.
    ''' </summary>
    Default Protected ReadOnly Property DayIsSavedAsIncomplete(DayIndex As Integer, Department As String) As Boolean
        Get
            Dim sStaffCode As String
            If GarviDex.EndOfDayByDepartment Then
                sStaffCode = mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(DayIndex)).DepartmentInfo(Department).Bookmark.StaffCode
                If sStaffCode <> "" Then
                    If sStaffCode <> "" Then Return True
                End If
                Return False
            End If

            sStaffCode = mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(DayIndex)).DepartmentInfo("").Bookmark.StaffCode
            If sStaffCode <> "" Then
                If sStaffCode = "" Then Return False
                Return True
            End If
            Return False
        End Get
    End Property

    ''' <summary>
    ''' In department mode this is True only if every filtered department is confirmed, so an empty
    ''' filter yields True.
    ''' </summary>
    Protected Property DayIsConfirmed(DayIndex As Integer) As Boolean
        Get
            If GarviDex.EndOfDayByDepartment Then
                For i As Integer = 0 To msDepartmentFilter.Count - 1
                    If mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(DayIndex)).DepartmentInfo(msDepartmentFilter(i)).IsConfirmed = False Then Return False
                Next
                Return True

            End If

            Return mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(DayIndex)).IsConfirmed
        End Get
        Set(value As Boolean)
            Dim sDay As Date = mtTimesheetStartDate.AddDays(DayIndex)

            If GarviDex.EndOfDayByDepartment Then
                For i As Integer = 0 To msDepartmentFilter.Count - 1
                    mTimesheetAPIv2_0.Days(sDay).DepartmentInfo(msDepartmentFilter(i)).IsConfirmed = value
                Next

                ' When confirming, every department is checked, not only the filtered ones. If any
                ' is still unconfirmed, the day-level flag is left as it was.
                If value Then
                    Dim sArr As List(Of String) = GarviDex.GetAllDepartmentNames()

                    For i As Integer = 0 To sArr.Count - 1
                        If Not mTimesheetAPIv2_0.Days(sDay).DepartmentInfo(sArr.Item(i)).IsConfirmed Then Return
                    Next
                End If
            End If
            ' This is reached when clearing, in whole-day mode, or once every department is
            ' confirmed.
            mTimesheetAPIv2_0.Days(sDay).IsConfirmed = value
        End Set
    End Property

    ''' <summary>
    ''' This works per department whether or not EndOfDayByDepartment is set.
    ''' </summary>
    Protected Property DayIsConfirmedForDepartment(DayIndex As Integer, Department As String) As Boolean
        Get
            Return mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(DayIndex)).DepartmentInfo(Department).IsConfirmed
        End Get
        Set(value As Boolean)
            Dim sDay As Date = mtTimesheetStartDate.AddDays(DayIndex)

            mTimesheetAPIv2_0.Days(sDay).DepartmentInfo(Department).IsConfirmed = value

            ' Clearing one department always clears the day flag, while setting it only marks the
            ' day once all departments agree.
            If value Then
                Dim sArr As List(Of String) = GarviDex.GetAllDepartmentNames()

                For i As Integer = 0 To sArr.Count - 1
                    If Not mTimesheetAPIv2_0.Days(sDay).DepartmentInfo(sArr(i)).IsConfirmed Then Return
                Next
            End If

            mTimesheetAPIv2_0.Days(sDay).IsConfirmed = value
        End Set
    End Property

    ''' <summary>
    ''' The lock applies to the whole current day, with no department split.
    ''' </summary>
    Private Property DayIsLocked As Boolean
        Get
            Return mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(miDayIndexBase14)).IsLocked
        End Get
        Set(value As Boolean)
            mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(miDayIndexBase14)).IsLocked = value
        End Set
    End Property


End Class
End Namespace
