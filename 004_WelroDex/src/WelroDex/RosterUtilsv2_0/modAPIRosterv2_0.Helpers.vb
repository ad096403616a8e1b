Imports ObsaTo.Core

Namespace WelroDex.RosterUtilsv2_0
    Partial Public Module modAPIRosterv2_0

        ''' <summary>
        ''' A copy of a roster day moved from FromDate to ToDate: every shift, split, department
        ''' entry and allowance input is cloned, and each split's start and end move by the whole
        ''' days between the two dates, so a 09:00 split on FromDate becomes a 09:00 split on
        ''' ToDate. The source day is left as it is.
        ''' </summary>
        Public Function CopyDay(ByVal FromDay As Roster.Day, ByVal FromDate As Date, ByVal ToDate As Date) As Roster.Day
            If FromDay Is Nothing Then Return New Roster.Day
            Dim NewDay As Roster.Day = ObsaTo.Core.APIClone(FromDay)
            Dim DayShift As TimeSpan = ToDate.Date - FromDate.Date
            If DayShift <> TimeSpan.Zero Then
                For ShiftIndex As Integer = 0 To NewDay.Shifts.Count - 1
                    For SplitIndex As Integer = 0 To NewDay.Shifts(ShiftIndex).Splits.Count - 1
                        With NewDay.Shifts(ShiftIndex).Splits(SplitIndex)
                            .StartTime = .StartTime.Add(DayShift)
                            .EndTime = .EndTime.Add(DayShift)
                        End With
                    Next
                Next
            End If
            Return NewDay
        End Function

        Friend Function CopyDayTo(ByVal FromDay As Roster.Day, ByVal FromDate As Date, ByVal ToDate As Date) As Roster.Day
            Return CopyDay(FromDay, FromDate, ToDate)
        End Function

        ''' <summary>
        ''' Makes sure both the current and the future pay group exist before ActiveAt picks one
        ''' for a period start, so a record read without a future set still gives a pay group
        ''' and never Nothing.
        ''' </summary>
        Friend Sub UpdateActiveAt(ByVal PayGroups As PayGroups, ByVal AtPeriodStartDate As Date)
            If PayGroups Is Nothing Then Exit Sub
            If PayGroups.Current Is Nothing Then PayGroups.Current = New PayGroup
            If PayGroups.Future Is Nothing Then PayGroups.Future = New PayGroup
            If PayGroups.FutureFullPayPeriodStartDate Is Nothing Then PayGroups.FutureFullPayPeriodStartDate = New OptionalDate
        End Sub

        ''' <summary>The actual sales figure, in cents, goes in the record's first slot.</summary>
        Friend Sub SetPrimarySite(ByVal target As Object, ByVal value As Object)
            DirectCast(target, Roster2.RosterRecord).SetPrimarySite(value)
        End Sub

        ''' <summary>The rostered minutes go in the slot after the projected sales.</summary>
        Friend Sub SetShiftEnd(ByVal target As Object, ByVal value As Object)
            DirectCast(target, Roster2.RosterRecord).SetShiftEnd(value)
        End Sub

        Friend Sub SendSalesAndBudgetsToSportal(ByVal SiteCode As String, ByVal SalesInfo As Object, ByVal DisableChangesToDataOnServer As Boolean)
            Global.WelroDex.modSportal.Send_SalesAndBudgetsToSportal(SiteCode, SalesInfo, DisableChangesToDataOnServer)
        End Sub

        Friend Function ExceptionToString(ByVal ex As Exception) As String
            Return ex.ToString()
        End Function

        Friend Function CompareSplitStartTimes(ByVal Split1 As Roster.Split, ByVal Split2 As Roster.Split) As Integer
            Return DateTime.Compare(Split1.StartTime, Split2.StartTime)
        End Function

        Friend Function TimesEqual(ByVal Time1 As clTime, ByVal Time2 As clTime) As Boolean
            Return Time1 = Time2
        End Function

        Friend Function GetOverlap(ByVal Period1 As clPeriod, ByVal Period2 As clPeriod) As Integer
            Return Period1.OverlapMinutes(Period2)
        End Function

        Friend Function GetDayKey(ByVal Days As Roster.DayList, ByVal DayIndex As Integer) As Date
            Return Days.Keys(DayIndex)
        End Function

        Friend Sub RemoveSplitAt(ByVal Splits As APIIDList(Of Roster.Split), ByVal SplitIndex As Integer)
            Splits.RemoveAt(SplitIndex)
        End Sub

        Friend Sub RemoveShiftAt(ByVal Shifts As APIIDList(Of Roster.Shift), ByVal ShiftIndex As Integer)
            Shifts.RemoveAt(ShiftIndex)
        End Sub

    End Module
End Namespace
