' Builds up to five time splits for one staff member on one roster day, writes them into a shift
' row of the in-memory roster mRoster, and refreshes the copied roster if anything was written.
' Each split's start and end take their date from the roster's base date plus DayIndex and their
' hour and minute from the supplied times. Midnight and next-day adjustments are applied before
' the split is stored. CreateShifts either reuses the row at RowIndex or appends a new one, and
' its first non-empty split replaces that row's existing splits. SaveSnapshotRoster passes the
' same mRoster to the shared roster helpers for saving.
Imports C1.C1Report
Imports WelroDex.Cloud.Constants
Imports ObsaTo
Imports NuevaText = WelroDex.Cloud.Text
Imports WelroDex.Cloud.Session
Imports WelroDex.Cloud.Data
Imports WelroDex.Cloud.Dialog
Imports WelroDex.Cloud.Windows
Imports WelroDex.Cloud.Classes
Imports WelroDex.Cloud


Namespace WelroDex
Partial Friend Class uctRosterAPIv2_0
    Inherits System.Windows.Forms.UserControl

    '------------------------------------------------------------
    ' The latest API Roster code.

    Private Sub CreateShifts(ByVal RowIndex As Integer, ByVal DayIndex As Integer, ByVal StaffCode As String, ByVal StartTime1 As Date, ByVal EndTime1 As Date, ByVal NextDay1 As Boolean, ByVal Department1 As String, ByVal Role1 As String, ByVal StartTime2 As Date, ByVal EndTime2 As Date, ByVal NextDay2 As Boolean, ByVal Department2 As String, ByVal Role2 As String, ByVal StartTime3 As Date, ByVal EndTime3 As Date, ByVal NextDay3 As Boolean, ByVal Department3 As String, ByVal Role3 As String, ByVal StartTime4 As Date, ByVal EndTime4 As Date, ByVal NextDay4 As Boolean, ByVal Department4 As String, ByVal Role4 As String, ByVal StartTime5 As Date, ByVal EndTime5 As Date, ByVal NextDay5 As Boolean, ByVal Department5 As String, ByVal Role5 As String)

        Dim split_start_time As Date
        Dim split_end_time As Date
        Dim nextDay As Boolean

        Dim Department As String
        Dim Role As String
        ' This flag does two jobs: it marks whether the row's old splits have been cleared yet,
        ' and afterwards whether any split was written at all.
        Dim LastSplitCreated As Boolean = False

        Dim split As ObsaTo.Core.Roster.Split

        Dim loop_count As Integer

        ' Each pass first loads split 1's values, and the Select below overwrites them for passes
        ' 1 to 4, so pass 0 alone keeps split 1.
        For loop_count = 0 To 4
            '---------------------------------------
            ' Split 1.
            split_start_time = New Date(App.RosterHelpers.RosterDate.AddDays(DayIndex).Year, App.RosterHelpers.RosterDate.AddDays(DayIndex).Month, App.RosterHelpers.RosterDate.AddDays(DayIndex).Day, StartTime1.Hour, StartTime1.Minute, 0)
            ' Only the hour and minute of the supplied times are kept, with seconds set to zero.
            ' For example, DayIndex 2 with EndTime1 at 17:30 gives 17:30 on the base roster date
            ' plus two days.
            split_end_time = New Date(App.RosterHelpers.RosterDate.AddDays(DayIndex).Year, App.RosterHelpers.RosterDate.AddDays(DayIndex).Month, App.RosterHelpers.RosterDate.AddDays(DayIndex).Day, EndTime1.Hour, EndTime1.Minute, 0)
            nextDay = NextDay1
            Department = Department1
            Role = Role1

            Select Case loop_count
                Case 1
                    '---------------------------------------
                    ' Split 2.
                    split_start_time = New Date(App.RosterHelpers.RosterDate.AddDays(DayIndex).Year, App.RosterHelpers.RosterDate.AddDays(DayIndex).Month, App.RosterHelpers.RosterDate.AddDays(DayIndex).Day, StartTime2.Hour, StartTime2.Minute, 0)
                    split_end_time = New Date(App.RosterHelpers.RosterDate.AddDays(DayIndex).Year, App.RosterHelpers.RosterDate.AddDays(DayIndex).Month, App.RosterHelpers.RosterDate.AddDays(DayIndex).Day, EndTime2.Hour, EndTime2.Minute, 0)
                    nextDay = NextDay2
                    Department = Department2
                    Role = Role2
                Case 2
                    '---------------------------------------
                    ' Split 3.
                    split_start_time = New Date(App.RosterHelpers.RosterDate.AddDays(DayIndex).Year, App.RosterHelpers.RosterDate.AddDays(DayIndex).Month, App.RosterHelpers.RosterDate.AddDays(DayIndex).Day, StartTime3.Hour, StartTime3.Minute, 0)
                    split_end_time = New Date(App.RosterHelpers.RosterDate.AddDays(DayIndex).Year, App.RosterHelpers.RosterDate.AddDays(DayIndex).Month, App.RosterHelpers.RosterDate.AddDays(DayIndex).Day, EndTime3.Hour, EndTime3.Minute, 0)
                    nextDay = NextDay3
                    Department = Department3
                    Role = Role3
                Case 3
                    '---------------------------------------
                    ' Split 4.
                    split_start_time = New Date(App.RosterHelpers.RosterDate.AddDays(DayIndex).Year, App.RosterHelpers.RosterDate.AddDays(DayIndex).Month, App.RosterHelpers.RosterDate.AddDays(DayIndex).Day, StartTime4.Hour, StartTime4.Minute, 0)
                    split_end_time = New Date(App.RosterHelpers.RosterDate.AddDays(DayIndex).Year, App.RosterHelpers.RosterDate.AddDays(DayIndex).Month, App.RosterHelpers.RosterDate.AddDays(DayIndex).Day, EndTime4.Hour, EndTime4.Minute, 0)
                    nextDay = NextDay4
                    Department = Department4
                    Role = Role4
                Case 4
                    '---------------------------------------
                    ' Split 5.
                    split_start_time = New Date(App.RosterHelpers.RosterDate.AddDays(DayIndex).Year, App.RosterHelpers.RosterDate.AddDays(DayIndex).Month, App.RosterHelpers.RosterDate.AddDays(DayIndex).Day, StartTime5.Hour, StartTime5.Minute, 0)
                    split_end_time = New Date(App.RosterHelpers.RosterDate.AddDays(DayIndex).Year, App.RosterHelpers.RosterDate.AddDays(DayIndex).Month, App.RosterHelpers.RosterDate.AddDays(DayIndex).Day, EndTime5.Hour, EndTime5.Minute, 0)
                    nextDay = NextDay5
                    Department = Department5
                    Role = Role5
            End Select

            ' A split counts as empty when its start and end share hour and minute, for example
            ' both 00:00. Empty splits are skipped entirely and neither add a row nor clear
            ' splits.
            If split_start_time.Hour <> split_end_time.Hour OrElse split_start_time.Minute <> split_end_time.Minute Then

                ' A RowIndex of -1 or past the end appends a new shift. RowIndex is then
                ' reassigned to that row, so later splits in this call land on the same new row
                ' instead of appending again.
                If RowIndex >= mRoster.Days(App.RosterHelpers.RosterDate.AddDays(DayIndex)).Shifts.Count OrElse RowIndex = -1 Then
                    mRoster.Days(App.RosterHelpers.RosterDate.AddDays(DayIndex)).Shifts.Add(New ObsaTo.Core.Roster.Shift)
                    RowIndex = mRoster.Days(App.RosterHelpers.RosterDate.AddDays(DayIndex)).Shifts.Count - 1
                End If

                ' This runs only for the first non-empty split, and it replaces the splits already
                ' on an existing row.
                If Not LastSplitCreated Then
                    mRoster.Days(App.RosterHelpers.RosterDate.AddDays(DayIndex)).Shifts(RowIndex).Splits.Clear()
                End If

                ' The times are formatted with the pattern stored under message text 231084, and
                ' the result is compared with 00:00.
                If split_start_time.ToString(StringTable.GetMessageText(231084)) = "00:00" Then ' blank we are forced to use 00:00
                    If split_start_time.Hour >= 24 AndAlso Not nextDay Then
                        split_start_time = split_start_time.AddDays(-1)
                    End If
                End If

                If split_end_time.ToString(StringTable.GetMessageText(231084)) = "00:00" Then ' blank we are forced to use 00:00
                    ' An end at midnight without the next-day flag is moved to the following
                    ' midnight. For example, 22:00 to 00:00 becomes a two-hour split instead of
                    ' ending before it starts.
                    If split_end_time.Hour = 0 AndAlso Not nextDay Then
                        split_end_time = split_end_time.AddDays(1)
                    End If
                End If

                ' These checks run after the midnight handling above, and each one can push its
                ' time one more day forward depending on the nextDay flag.
                If WithinMidnightStart(split_start_time, nextDay) Then
                    split_start_time = split_start_time.AddDays(1)
                End If

                If WithinMidnightEnd(split_end_time, nextDay) Then
                    split_end_time = split_end_time.AddDays(1)
                End If

                split = New ObsaTo.Core.Roster.Split
                split.StartTime = split_start_time
                split.EndTime = split_end_time
                ' An empty department falls back to the staff member's department, looked up with
                ' the session username and StaffCode.
                split.Department = If(Department = "", GetStaffDepartment(modSession.Username, StaffCode), Department)
                split.Role = Role
                split.EndShiftType = ObsaTo.Core.ShiftEndType.NORMAL

                ' The staff code is written again on every non-empty split, always with the same
                ' value, so a newly appended row gets it from its first split.
                mRoster.Days(App.RosterHelpers.RosterDate.AddDays(DayIndex)).Shifts(RowIndex).StaffCode = StaffCode
                mRoster.Days(App.RosterHelpers.RosterDate.AddDays(DayIndex)).Shifts(RowIndex).Splits.Add(split)
                LastSplitCreated = True
            End If
        Next

        ' The copied roster is refreshed only when at least one split was written. An all-empty
        ' call leaves the roster unchanged.
        If LastSplitCreated Then
            RefreshCopiedRoster()
        End If

    End Sub

    Protected Overridable Sub SaveSnapshotRoster()

        ' Saves the whole mRoster, including any splits written by CreateShifts, with the parent
        ' form, no second argument and the helpers' current roster type.
        App.RosterHelpers.SaveRoster(Me.ParentForm, Nothing, mRoster, App.RosterHelpers.RosterType)
    End Sub

End Class
End Namespace
