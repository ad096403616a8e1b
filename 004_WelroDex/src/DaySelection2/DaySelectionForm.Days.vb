Imports WelroDex

Namespace DaySelection2
Partial Friend Class DaySelectionForm

    ''' <summary>
    ''' Opens the picker for one staff member's days. Each tick box is named after its weekday,
    ''' the second week shows only for fortnightly rosters, the source day (DayIndex) cannot be
    ''' picked, and confirmed days start ticked so unticking one asks before its signature goes.
    ''' IsDirty stays True until OK is accepted, so a cancelled dialog reads as dirty.
    ''' </summary>
    Public Sub New(ByVal DayIndex As Integer, ByVal StaffCode As String, ByVal Submitted As clSubmitted)
        Me.New()
        SubmittedSettings = Submitted
        Signature = StaffCode
        ReDim SelectedDays(13)
        IsDirty = True

        Dim lastDay As Integer = If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)
        For i As Integer = 0 To 13
            Dim dayCheck As CheckBox = CType(grpDays.Controls.Item("chkDay_" & CStr(i)), CheckBox)
            If dayCheck Is Nothing Then Continue For
            dayCheck.Text = _comodMain.GetWeekdayNameFromIndex(i, _comodFiles.GarviDex.StartingWeekDayIndex, True)
            dayCheck.Visible = i <= lastDay
            dayCheck.Enabled = i <> DayIndex
            dayCheck.Checked = i <> DayIndex AndAlso Submitted IsNot Nothing AndAlso Submitted.DayIsConfirmed IsNot Nothing AndAlso
                               i < Submitted.DayIsConfirmed.Length AndAlso Submitted.DayIsConfirmed(i)
        Next
    End Sub

End Class
End Namespace
