' Converts between a real date and time and an hour-and-minute value counted from midnight of a
' reference day. Hours of 24 or more, or below zero, stand for times on the following or preceding
' days, and the two functions map in opposite directions between these forms.
Option Explicit On
Option Strict On

Namespace WelroDex.TimesheetUtilsv2_0._Time
    Public Module modAPITime

#Region "Methods: Date/Time"

        ''' <summary>
        ''' The hour is counted from midnight of DatePortion's day. For example, 02:30 on the day
        ''' after DatePortion gives a day difference of 1, so Hour = 2 + 24 = 26 and Minute = 30.
        ''' Both dates pass through ToShortDateString and back, so their times of day are dropped
        ''' before they are subtracted.
        ''' </summary>
        Public Function ConvertFromDateTime(TimePortion As Date, DatePortion As Date) As ObsaTo.Core.Time

            Return New ObsaTo.Core.Time With {
                .Hour = CInt(TimePortion.Hour + (CDate(TimePortion.ToShortDateString) - CDate(DatePortion.ToShortDateString)).TotalDays * 24),
                .Minute = TimePortion.Minute}

        End Function

        Public Function ConvertToDateTime(ByVal Time As ObsaTo.Core.Time, ByVal DateTime As DateTime) As DateTime
            'Convert to date
            Dim tmpDate As Date = DateTime.Date
            Dim tmpHour As Integer

            ' The out-of-range hour is folded into the date: 26 gives the next day at hour 2, and
            ' -2 gives the previous day at hour 22.
            If Time.Hour >= 0 AndAlso Time.Hour < 24 Then
                tmpHour = Time.Hour

            ElseIf Time.Hour >= 24 AndAlso Time.Hour < 48 Then
                tmpDate = tmpDate.AddDays(1)

                tmpHour = Time.Hour - 24

            ElseIf Time.Hour >= 48 Then
                tmpDate = tmpDate.AddDays(2)
                tmpHour = Time.Hour - 48

            Else

                tmpDate = tmpDate.AddDays(-1)

                tmpHour = 24 + Time.Hour

            End If

            Dim tmpDateTime As Date = tmpDate.AddHours(tmpHour)

            Return tmpDateTime.AddMinutes(Time.Minute)

        End Function

#End Region

    End Module

End Namespace
