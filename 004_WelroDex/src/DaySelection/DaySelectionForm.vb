' Dialog for choosing the weekdays to copy onto. Six checkboxes stand for the seven days minus one
' skipped day. OK turns them into seven flags for the target form's CopyToDays and then closes.
' Select and Clear set all six boxes at once, and F1 opens a help topic.
Namespace DaySelection
Friend Class DaySelectionForm

    Private TargetForm As AvailabilityEditor.AvailabilityForm
    ''' <summary>
    ''' Day from 0 to 6 that has no checkbox; GetWeekdays always reports it False.
    ''' </summary>
    Private SkippedDayIndex As Integer

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim Days As Boolean() = New Boolean(6) {}
        Days = GetWeekdays()
        TargetForm.CopyToDays(Days(0), Days(1), Days(2), Days(3), Days(4), Days(5), Days(6))
        Me.Close()
    End Sub

    Private Function GetWeekdays() As Boolean()
        Dim Days() As Boolean = New Boolean(6) {}
        Dim CheckBox As CheckBox
        Dim Index As Integer

        ' Boxes after the skipped day shift down by one, so with SkippedDayIndex 2 the days 3 to 6
        ' read chkDay_2 to chkDay_5.
        For Index = 0 To 6
            Select Case Index
                Case Is < SkippedDayIndex
                    CheckBox = CType(grpDays.Controls("chkDay_" & Index), CheckBox)
                    Days(Index) = CheckBox.Checked
                Case SkippedDayIndex
                    Days(Index) = False
                Case Is > SkippedDayIndex
                    CheckBox = CType(grpDays.Controls("chkDay_" & Index - 1), CheckBox)
                    Days(Index) = CheckBox.Checked
            End Select
        Next
        Return Days
    End Function

    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        SelectAll(True)
    End Sub

    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        SelectAll(False)
    End Sub

    Private Sub SelectAll(ByVal state As Boolean)
        ' Only six boxes exist, chkDay_0 to chkDay_5.
        For i As Integer = 0 To 5
            CType(grpDays.Controls("chkDay_" & i), CheckBox).Checked = state
        Next
    End Sub

    Private Sub Weekdays_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F1 Then
            e.Handled = True
            ' The help file is looked up in the application's own directory.
            Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "\Help.chm", HelpNavigator.Topic, "SelectWeekdays.htm")
        End If
    End Sub

    Private Sub Weekdays_Shown(sender As System.Object, e As System.EventArgs) Handles MyBase.Shown
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
    End Sub
End Class
End Namespace
