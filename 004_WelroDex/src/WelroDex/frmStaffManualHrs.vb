' A dialog that lists one week of per-day hours in a grid, or two weeks when fortnightly
' timesheets are on, with rows ordered from the starting weekday and a running total. Confirming
' converts each row to minutes in retMinutes at its original slot and clears retCancelled; the
' caller reads both after closing.
Namespace WelroDex
Public Class frmStaffManualHrs

    Sub New(ByVal Hours() As Single, ByVal StaffName As String)

        ' This call is required by the designer.
        InitializeComponent()

        Dim lastIndex As Integer
        If GarviDex.FortnightlyTimesheet Then
            lastIndex = 13
        Else
            lastIndex = 6
        End If

        For i As Integer = 0 To lastIndex
            ' Maps row to array slot, second week offset by 7: with start index 3, row 5 gives
            ' (3+5) Mod 7 = 1, row 9 gives 12 Mod 7 + 7 = 12.
            Dim col As Integer = (GarviDex.StartingWeekDayIndex + i) Mod 7 + If(i > 6, 7, 0)
            grdMain.usrRows.Add(Nothing, {GetWeekdayNameFromIndex(i Mod 7, GarviDex.StartingWeekDayIndex, False) & IIf(i > 6, " 2", ""), Hours(col)})
        Next
        RecalculateTotal()
        Me.Text = "Input Manual Hours for " & StaffName

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim lastIndex As Integer = grdMain.usrRows.Count - 1
        For i As Integer = 0 To lastIndex
            Dim col As Integer = (GarviDex.StartingWeekDayIndex + i) Mod 7 + If(i > 6, 7, 0)
            ' Uses the constructor's mapping so each row returns to the slot it was read from.
            retMinutes(col) = grdMain(1, i).Value * 60
        Next
        retCancelled = False
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Public retMinutes(13) As Single
    ''' <summary>
    ''' Starts True, so closing by Cancel or the window button counts as cancelled.
    ''' </summary>
    Public retCancelled As Boolean = True

    Private Sub grdMain_usrCellValueChanged(Row As Integer, Col As Integer, ByVal ColName As String, ByVal OldValue As String, ByRef IsValid As Boolean) Handles grdMain.usrCellValueChanged
        ' Keeps the total label current after each edit.
        RecalculateTotal()
    End Sub

    Private Sub RecalculateTotal()
        Dim Result As Single
        Dim LastRow As Integer = grdMain.usrRows.Count - 1
        For RowI As Integer = 0 To LastRow
            Result += grdMain(1, RowI).Value
        Next
        lblTotal.Text = Result
    End Sub

    Private Sub frmStaffManualHrs_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
    End Sub
End Class
End Namespace
