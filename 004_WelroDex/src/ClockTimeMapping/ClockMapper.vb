' Converts a clock record between the core ClockTime form and the WelroDex roster and pay clock
' forms. The core form stores GPS coordinates as Long values scaled by 100000, and the WelroDex
' forms store them as Single. The core form also holds a full date-time, while the WelroDex forms
' hold minutes since midnight, so each function takes DayDate to supply the day. A round trip may
' not give back the exact scaled GPS value, because a Single holds only about seven significant
' digits and CLng rounds to the nearest whole number.
Namespace ClockTimeMapping
Module ClockMapper

    ''' <summary>
    ''' Divides each scaled coordinate back to degrees, so 5123456 becomes about 51.23456. CInt
    ''' throws an OverflowException if LocID is outside the Integer range. The Opt list goes through
    ''' Clone rather than being assigned directly.
    ''' </summary>
    Public Function ToRosterClock(ByVal Clock As ObsaTo.Core.ClockTimes.ClockTime, ByVal DayDate As Date) As WelroDex.clClockTimes.clClock
        Return New WelroDex.clClockTimes.clClock With {
            .ClockedIntoRole = Clock.ClockedIntoRole,
            .Department = Clock.Department,
            .GPSx = CSng(Clock.GPSxTimes100000 / 100000.0),
            .GPSy = CSng(Clock.GPSyTimes100000 / 100000.0),
            .IsAdded = Clock.IsAdded,
            .IsClockIn = Clock.IsClockIn,
            .IsMobile = Clock.IsMobile,
            .IsMobileManual = Clock.IsMobileManual,
            .LocID = CInt(Clock.LocID),
            .MobileManualLocation = Clock.MobileManualLocation,
            .MobileTimeDiffMins = Clock.MobileTimeDiffMins,
            .Time = New WelroDex.clTime(DayDate, Clock.Time),
            .OptAllow = WelroDex._comodMain.Clone(Of List(Of ObsaTo.Core.OptAllowance.Input))(Clock.Opt)
        }
    End Function

    ''' <summary>
    ''' Only the date part of DayDate is used. A DayDate at any hour with 570 minutes since midnight
    ''' gives 09:30 on that day, and minutes past 1440 roll into the next day.
    ''' </summary>
    Public Function ToClockTime(ByVal Clock As WelroDex.clClockTimes.clClock, ByVal DayDate As Date) As ObsaTo.Core.ClockTimes.ClockTime
        Return New ObsaTo.Core.ClockTimes.ClockTime With {
            .ClockedIntoRole = Clock.ClockedIntoRole,
            .Department = Clock.Department,
            .GPSxTimes100000 = CLng(Clock.GPSx * 100000.0F),
            .GPSyTimes100000 = CLng(Clock.GPSy * 100000.0F),
            .IsAdded = Clock.IsAdded,
            .IsClockIn = Clock.IsClockIn,
            .IsMobile = Clock.IsMobile,
            .IsMobileManual = Clock.IsMobileManual,
            .LocID = Clock.LocID,
            .MobileManualLocation = Clock.MobileManualLocation,
            .MobileTimeDiffMins = Clock.MobileTimeDiffMins,
            .Time = DayDate.Date.AddMinutes(Clock.Time.MinutesSinceMidnight)
        }
    End Function

    ''' <summary>
    ''' The pay clock's IsAltered flag becomes IsAdded, and its ClockedInRole becomes
    ''' ClockedIntoRole.
    ''' </summary>
    Public Function ToClockTimeFromPay(ByVal Clock As WelroDex.clPays.clClock, ByVal DayDate As Date) As ObsaTo.Core.ClockTimes.ClockTime
        Return New ObsaTo.Core.ClockTimes.ClockTime With {
            .ClockedIntoRole = Clock.ClockedInRole,
            .Department = Clock.Department,
            .GPSxTimes100000 = CLng(Clock.GPSx * 100000.0F),
            .GPSyTimes100000 = CLng(Clock.GPSy * 100000.0F),
            .IsAdded = Clock.IsAltered,
            .IsClockIn = Clock.IsClockIn,
            .IsMobile = Clock.IsMobile,
            .IsMobileManual = Clock.IsMobileManual,
            .MobileManualLocation = Clock.MobileManualLocation,
            .MobileTimeDiffMins = Clock.MobileTimeDiffMins,
            .Time = DayDate.Date.AddMinutes(Clock.ClockTime.MinutesSinceMidnight)
        }
    End Function

End Module
End Namespace
