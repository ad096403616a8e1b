Namespace DaySelection
Partial Friend Class DaySelectionForm

    ''' <summary>
    ''' Offers the six weekdays other than SkippedDayIndex (the day being copied) of TargetForm,
    ''' which takes the chosen days in CopyToDays. The copy covers the entry's own dates, so the
    ''' two dates only come along with the call.
    ''' </summary>
    Public Sub New(ByVal TargetForm As AvailabilityEditor.AvailabilityForm, ByVal SkippedDayIndex As Integer, ByVal EffectiveFrom As Date, ByVal EffectiveTo As Date)
        InitializeComponent()

        Me.TargetForm = TargetForm
        Me.SkippedDayIndex = SkippedDayIndex

        ' chkDay_0 to chkDay_5 stand for the days in order with the skipped day left out.
        For i As Integer = 0 To 5
            CType(grpDays.Controls("chkDay_" & i), CheckBox).Text = _comodMain.GetWeekdayNameFromGarviDexDayIndex(If(i < SkippedDayIndex, i, i + 1), False)
        Next
    End Sub

End Class
End Namespace
