Namespace WelroDex.TimesheetUtilsv2_0
    Partial Public Module modAPITimesheetv2_0

        Friend Sub SetActualSales(ByVal book As clSubmitted, ByVal dayIndex As Integer, ByVal department As String, ByVal value As Single)
            book.ActualSales(dayIndex, department) = value
        End Sub

        Friend Sub SetDepartmentNotes(ByVal book As clSubmitted, ByVal dayIndex As Integer, ByVal department As String, ByVal notes As String)
            book.DepartmentNotes(dayIndex, department) = notes
        End Sub

        Friend Sub SetDayConfirmed(ByVal book As clSubmitted, ByVal dayIndex As Integer, ByVal department As String, ByVal value As Boolean)
            book.DayIsConfirmedForDepartment(dayIndex, department) = value
        End Sub

        Friend Function HasPaidSplit(ByVal row As clSubmitted.clRow) As Boolean
            Return row.HasAtLeastOnePaidSplit()
        End Function

        Friend Function PrintSettingsFromUserSettings(ByVal userSettings As ObsaTo.Core.UserSettings) As clSiteSettings
            Return UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.ConvertToclSiteSettingsForPrinting(userSettings)
        End Function

        Friend Function ToOldPayGroupFormat(ByVal payGroup As ObsaTo.Core.PayGroup) As clGroups.clPayGroup
            Return PayGroupUtilsv2_0.modAPIPayGroupv2_0.ConvertToOldPayGroupFormat(payGroup)
        End Function

        Friend Function SubtractDates(ByVal later As Date, ByVal earlier As Date) As TimeSpan
            Return later - earlier
        End Function

        Friend Sub ClearShifts(ByVal shifts As ObsaTo.Core.APIIDList(Of ObsaTo.Core.Timesheet.Shift))
            shifts.Clear()
        End Sub

        Friend Function PeriodContains(ByVal period As clPeriod, ByVal checkSpan As clPeriod, ByVal includeBounds As Boolean) As Boolean
            Return period.Contains(checkSpan, includeBounds)
        End Function

        Friend Function PromptRetry(ByVal form As Form, ByVal message As Object) As Boolean
            Return _comodLockForm.PromptForRetry(form, CStr(message))
        End Function

    End Module
End Namespace
