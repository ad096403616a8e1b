' Shows a 140-day calendar grid (_calMain) of staff leave and keeps a leave count and a staff-name
' list for each cell in step with it. A caller passes a date-sorted leave list to
' populateLeaveCells. That method maps each date to a cell offset from the calendar's start date
' and pushes the counts and names into the calendar. The list is kept so that each start-date
' change raised by the calendar rebuilds the cells against the new start.
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.Linq

Namespace WelroDex
Public Class frmAvailabilityCalendar

    ''' <summary>
    ''' One slot per calendar cell: 7 columns by 20 rows, indexes 0 to 139.
    ''' </summary>
    Private LeaveCellCount() As Integer = New Integer(7 * 20 - 1) {}

    ''' <summary>
    ''' Names per cell, using the same indexing as LeaveCellCount; cells without leave stay Nothing.
    ''' </summary>
    Private LeaveStaffNames() As List(Of String) = New List(Of String)(7 * 20 - 1) {}

    Private StaffNamesOnLeave As New Generic.List(Of String)

    ''' <summary>
    ''' Set by each populateLeaveCells call, so later redraws use the most recently loaded list.
    ''' </summary>
    Private ListOfLeave As Generic.SortedList(Of DateTime, List(Of String))

    Private FormTop As Integer
    Private FormLeft As Integer

    Private Sub frmAvailabilityCalendar_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Control.CheckForIllegalCrossThreadCalls = False

        FormTop = Me.Top
        FormLeft = Me.Left

        'Load Dates into Calendar

        With _calMain
            ' Hands the public holidays from _comodFiles to the calendar.
            ._PubHols = _comodFiles.PubHols
        End With

    End Sub

    Private Sub frmAvailabilityCalendar_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Dim frm As Form = Me
        Helpers2.SkinModule.SkinFormAndFitScreen(frm, True)
    End Sub

    Private Sub butToday_Click(sender As Object, e As EventArgs) Handles butToday.Click
        JumpToToday()
    End Sub

    Public Sub JumpToToday()
        _calMain._StartDate = Now()
    End Sub

    Private Sub butClose_Click(sender As Object, e As EventArgs) Handles butClose.Click
        Me.Close()
    End Sub

    Public Sub populateLeaveCells(ListOfDates As Generic.SortedList(Of Date, List(Of String)))
        Dim iCell As Integer = 0
        Dim TestDate As New Date
        Dim i As Integer

        Me.LeaveCellCount = New Integer(1) {}
        Me.LeaveCellCount = New Integer(7 * 20 - 1) {}
        Me.LeaveStaffNames = New List(Of String)(1) {}
        Me.LeaveStaffNames = New List(Of String)(7 * 20 - 1) {}

        'keep a copy of ListOfDates for recalc purposes
        Me.ListOfLeave = ListOfDates

        Try
            For i = 0 To Me.LeaveCellCount.Length - 1
                Me.LeaveCellCount(i) = 0
            Next

            For Each entry As KeyValuePair(Of DateTime, List(Of String)) In ListOfDates

                'get date
                TestDate = entry.Key

                ' Dates pass only if they fall from one day before the start up to, but not
                ' including, day 139. This keeps the start day's midnight entry when the start
                ' date carries a time of day.
                If TestDate < _calMain._StartDate.AddDays(7 * 20 - 1) And TestDate >= _calMain._StartDate.AddDays(0 - 1.0) Then

                    'get offset
                    iCell = CInt(Math.Ceiling(TestDate.Subtract(_calMain._StartDate).TotalDays))

                    ' Ceiling rounds partial days up. With a start at 10:00, the next day's
                    ' midnight is 0.58 days on and lands in cell 1, while the start day's own
                    ' midnight is -0.42 days and lands in cell 0.
                    If iCell >= 0 And iCell <= Me.LeaveCellCount.Length - 1 Then

                        'set cell contents
                        Dim StaffList As List(Of String) = ListOfDates(TestDate)
                        Me.LeaveStaffNames(iCell) = StaffList
                        Me.LeaveCellCount(iCell) = StaffList.Count

                    End If

                End If

            Next

        Catch ex As Exception
            MessageBox.modMessageBox.Show(Me, ex.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        ' The calendar receives the arrays even after an error, holding whatever cells were filled
        ' before it.
        _calMain._SetCountOfOnLeave(Me.LeaveCellCount)
        _calMain._setStaffNamesOnLeave(Me.LeaveStaffNames)

    End Sub

    Private Sub _DateRangeSelected(StartDate As DateTime, EndDate As DateTime) Handles _calMain._DateRangeSelected

    End Sub

    Private Sub _StartDateChanged(ByVal StartDate As System.DateTime, ByVal bHideDateRows As Boolean, ByRef LeaveCellCount() As Integer) Handles _calMain._StartDateChanged

        ' Stays Nothing until populateLeaveCells has run once, so start-date changes before then
        ' redraw no leave.
        If Not Me.ListOfLeave Is Nothing Then
            'reload to stop display issues on Previous/Next clicks
            Me.populateLeaveCells(Me.ListOfLeave)

        End If

    End Sub
End Class
End Namespace
