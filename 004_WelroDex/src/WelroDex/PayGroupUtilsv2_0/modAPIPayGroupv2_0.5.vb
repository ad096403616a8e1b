' Builds a new v2_0 Group from an old clGroups.clGroup by copying each setting across field by
' field. The one function reads the old group in a fixed order and appends to the new group's
' lists as it goes: top-level flags, accruals, overtime settings, casual loading, auto insert,
' shift break, calculations, then rules. Nested rule objects are passed to ConvertFromOldRule, and
' each result is cast to Rule. The old group is only read, never changed. Values are assigned
' straight onto the new Group's sub-objects, such as MinEngage and OT, so the code relies on New
' Group creating them.
Imports ObsaTo.Core

Namespace WelroDex.PayGroupUtilsv2_0
Partial Public Module modAPIPayGroupv2_0

#Region "Conversion from clGroups.clGroup"

    ''' <summary>
    ''' Returns a freshly built Group. OldGroup must not be Nothing, because the With block reads
    ''' its members right away and would throw.
    ''' </summary>
    Public Function ConvertFromOldGroupFormat(ByVal OldGroup As clGroups.clGroup) As Group
        Dim g As New Group
        With OldGroup
            g.Name = .Name
            g.ShowOnPayrollReports = .ShowOnPayrollReports
            g.NotToPayroll = .NotToPayroll
            g.MinEngage.MinsOnDay = .MinEngage.MinsOnDay
            g.MinEngage.MinsOnPH = .MinEngage.MinsOnPH
            g.UsePHRules = .UsePHRules
            g.PHHoursDoNotCountAsWorked = .PHHoursDoNotCountAsWorked

            ' Accruals keep their original order. An empty old list leaves g.Accruals empty.
            For i As Integer = 0 To .Accruals.Count - 1
                Dim oa As clGroups.clAccrual = .Accruals(i)
                Dim na As New Accrual
                na.Name = oa.Name
                na.Minutes = oa.Minutes
                na.AllowNegBal = oa.AllowNegativeBalance
                na.NegBalValue = oa.NegativeBalanceValue
                na.NoPromptOnNegBal = oa.NoPromptOnNegativeBalance
                ' Enum and numeric casts convert by underlying value, so the old basis values must
                ' match the AccrualBasis members value for value.
                na.Basis = CType(oa.Basis, AccrualBasis)
                na.AddTSCol = oa.AddTSCol
                na.AccrueDay = oa.AccrueDay
                na.AccrueMonth = oa.AccrueMonth
                na.MaxMins = oa.MaxMins
                ' The old StateWeeks is indexed from 1 to 9, with AAT at 1 and WA at 9, and each
                ' slot is keyed by a State member in the new object. Old index 0 is never read.
                na.StateWeeks(State.AAT) = oa.StateWeeks(1)
                na.StateWeeks(State.ACT) = oa.StateWeeks(2)
                na.StateWeeks(State.NSW) = oa.StateWeeks(3)
                na.StateWeeks(State.NT) = oa.StateWeeks(4)
                na.StateWeeks(State.QLD) = oa.StateWeeks(5)
                na.StateWeeks(State.SA) = oa.StateWeeks(6)
                na.StateWeeks(State.TAS) = oa.StateWeeks(7)
                na.StateWeeks(State.VIC) = oa.StateWeeks(8)
                na.StateWeeks(State.WA) = oa.StateWeeks(9)
                g.Accruals.Add(na)
            Next

            '--- OT Rules ---
            Dim ot As clGroups.Overtime = .OT
            g.OT.Use = ot.Use
            g.OT.AllowOverride = ot.AllowOverride
            g.OT.MaxStarts.PerWeek = ot.MaxStarts.PerWeek
            g.OT.MaxStarts.AllowBal = ot.MaxStarts.AllowBal
            g.OT.OverSecondMins = ot.OverSecondMins
            g.OT.AftMinsWk = ot.AftMinsWk
            g.OT.AftMinsWk2 = ot.AftMinsWk2
            g.OT.AftMins2Wk = ot.AftMins2Wk
            g.OT.AftMins4Wk = ot.AftMins4Wk
            g.OT.AftMins8Wk = ot.AftMins8Wk
            g.OT.AftMinsFN = ot.AftMinsFN
            g.OT.CalcOTFromDayIndex = ot.CalcOTFromDayIndex
            ' The old FromNonRosterHours flag and NonRosterHoursRole become the Use and Role of
            ' the new NonRosterHrs sub-object.
            g.OT.NonRosterHrs.Use = ot.FromNonRosterHours
            g.OT.NonRosterHrs.Role = ot.NonRosterHoursRole
            g.OT.DailyOTDoesNotContributeToWeeklyLimit = ot.DailyOTDoesNotContributeToWeeklyLimit
            g.OT.MaxIsPerShift = ot.MaxIsPerShift

            For i As Integer = 0 To ot.Rules.Count - 1
                Dim r As New OTRule
                With ot.Rules(i)
                    ' Old rules may hold Nothing for StartsAfter or Span. When they do, the new
                    ' rule keeps whatever times it was constructed with, while UseStartsAfter and
                    ' UseSpan are still copied.
                    If Not .StartsAfter Is Nothing Then
                        r.StartsAfter.Minute = .StartsAfter.Minute
                        r.StartsAfter.Hour = .StartsAfter.Hour
                    End If
                    r.UseStartsAfter = .UseStartsAfter
                    r.AfterMins = .AfterMins
                    r.AfterMinsNoBreak = .AfterMinsNoBreak
                    If Not .Span Is Nothing Then
                        r.Span.StartTime.Hour = .Span.StartTime.Hour
                        r.Span.StartTime.Minute = .Span.StartTime.Minute
                        r.Span.EndTime.Hour = .Span.EndTime.Hour
                        r.Span.EndTime.Minute = .Span.EndTime.Minute
                    End If
                    r.UseSpan = .UseSpan
                    ' TimeType is cast by value to ApplicTimeType, so both enums must share their
                    ' numbering.
                    r.TimeType = CType(.TimeType, ApplicTimeType)
                    r.MinsBetweenShiftsLessThan = .MinsBetweenShiftsLessThan
                    ' The new array is sized to match the old count. For example, a count of 7
                    ' gives New Boolean(6), which has indices 0 to 6, and a count of 0 gives New
                    ' Boolean(-1), an empty array.
                    r.NADays = New Boolean(.NADays.Count - 1) {}
                    For j As Integer = 0 To .NADays.Count - 1
                        r.NADays(j) = .NADays(j)
                    Next
                End With
                g.OT.Rules.Add(r)
            Next

            With ot.AdvancedAlloc
                g.OT.Advanced.Use = .Use
                g.OT.Advanced.UsePHRules = .UsePHRules
                For i As Integer = 0 To .Rules.Count - 1
                    ' Advanced allocation rules and their PH rules go through the same
                    ' ConvertFromOldRule conversion as the group-level rules near the end.
                    g.OT.Advanced.Rules.Add(CType(ConvertFromOldRule(.Rules.Item(i)), Rule))
                Next
                For i As Integer = 0 To .PHRules.Count - 1
                    g.OT.Advanced.PHRules.Add(CType(ConvertFromOldRule(.PHRules.Item(i)), Rule))
                Next
            End With

            With ot.AfterStartTime
                g.OT.AfterStartTime.Use = .Use
                g.OT.AfterStartTime.Minutes = .Minutes
            End With

            '--- OT PH Rules ---
            With ot.PHRules
                ' UseSpan is copied even when Span is Nothing. In that case the new PH span keeps
                ' its constructed start and end times.
                g.OT.PHRules.UseSpan = .UseSpan
                If Not .Span Is Nothing Then
                    g.OT.PHRules.Span.EndTime.Hour = .Span.EndTime.Hour
                    g.OT.PHRules.Span.EndTime.Minute = .Span.EndTime.Minute
                    g.OT.PHRules.Span.StartTime.Hour = .Span.StartTime.Hour
                    g.OT.PHRules.Span.StartTime.Minute = .Span.StartTime.Minute
                End If
                g.OT.PHRules.TimeType = CType(.TimeType, ApplicTimeType)
                g.OT.PHRules.AfterMins = .AfterMins
            End With

            '--- OT Allocations ---
            Dim alloc As clGroups.clAlloc = ot.Alloc
            ' Alloc is built in four parts: Standard, Sat, Sun and PH. PerWeek and PerPay come
            ' from the top level of the old allocation.
            With g.OT.Alloc
                .PerWeek = alloc.PerWeek
                .PerPay = alloc.PerPay

                With .Standard
                    ' For Standard, AftMins, Col, ColAftMins and NextDay are read from the old
                    ' allocation's top-level fields. ColAftCritTime, CritTime and UseCritTime are
                    ' read from alloc.Standard.
                    .AftMins = alloc.AftMins
                    .Col = alloc.Col
                    .ColAftCritTime = alloc.Standard.ColAftCritTime
                    .ColAftMins = alloc.ColAftMins
                    If Not alloc.Standard.CritTime Is Nothing Then
                        .CritTime.Hour = alloc.Standard.CritTime.Hour
                        .CritTime.Minute = alloc.Standard.CritTime.Minute
                    End If
                    .UseCritTime = alloc.Standard.UseCritTime
                    .NextDay = alloc.NextDay
                End With

                With .Sat
                    .AftMins = alloc.Sat.AftMins
                    .Col = alloc.Sat.Col
                    .ColAftCritTime = alloc.Sat.ColAftCritTime
                    .ColAftMins = alloc.Sat.ColAftMins
                    If Not alloc.Sat.CritTime Is Nothing Then
                        .CritTime.Hour = alloc.Sat.CritTime.Hour
                        .CritTime.Minute = alloc.Sat.CritTime.Minute
                    End If
                    ' Sat, Sun and PH each carry a Use flag, while Standard does not.
                    .Use = alloc.Sat.Use
                    .UseCritTime = alloc.Sat.UseCritTime
                End With

                With .Sun
                    .AftMins = alloc.Sun.AftMins
                    .Col = alloc.Sun.Col
                    .ColAftCritTime = alloc.Sun.ColAftCritTime
                    .ColAftMins = alloc.Sun.ColAftMins
                    If Not alloc.Sun.CritTime Is Nothing Then
                        .CritTime.Hour = alloc.Sun.CritTime.Hour
                        .CritTime.Minute = alloc.Sun.CritTime.Minute
                    End If
                    .Use = alloc.Sun.Use
                    .UseCritTime = alloc.Sun.UseCritTime
                End With

                With .PH
                    .AftMins = alloc.PH.AftMins
                    .Col = alloc.PH.Col
                    .ColAftCritTime = alloc.PH.ColAftCritTime
                    ' Only the PH block replaces a Nothing ColAftMins with an empty string. Sat
                    ' and Sun copy the value as it is.
                    .ColAftMins = If(alloc.PH.ColAftMins, "")
                    If Not alloc.PH.CritTime Is Nothing Then
                        .CritTime.Hour = alloc.PH.CritTime.Hour
                        .CritTime.Minute = alloc.PH.CritTime.Minute
                    End If
                    .UseCritTime = alloc.PH.UseCritTime
                    .Use = alloc.PH.Use
                End With

            End With

            '--- Casual Loading ---
            Dim cs As clGroups.clCasLoad = OldGroup.CasLoad
            ' Casual loading settings are read from OldGroup directly rather than through the With
            ' shorthand, but they come from the same object.
            g.CasLoad.Use = cs.Use
            g.CasLoad.Percent = cs.Percent
            g.CasLoad.InBase = cs.InBase
            g.CasLoad.BeforeCalc = cs.BeforeCalc
            g.CasLoad.AddToCalc = cs.AddToCalc

            '--- Auto Insert ---
            Dim ai As clGroups.clAutoIns = OldGroup.AutoIns
            g.AutoIns.Type = ai.Type
            g.AutoIns.Use = ai.Use
            g.AutoIns.OverMins = ai.OverMins
            g.AutoIns.Mins = ai.Mins

            '--- Shift Break ---
            g.MinShiftBreak.Use = .BreakBetweenShifts
            g.MinShiftBreak.HrsMin = .BreakBetweenShiftsFirstHour
            g.MinShiftBreak.HrsMax = .BreakBetweenShiftsSecondHour

            '--- Calculations ---
            For i As Integer = 0 To .Calc.Count - 1
                Dim oc As clGroups.clCalc = .Calc(i)
                Dim nc As New Calc
                nc.ByDay = oc.ByDay
                ' Cols and Cols2 are filled one element at a time into the new Calc's own lists.
                ' The old list objects are not shared.
                For j As Integer = 0 To oc.Cols.Count - 1
                    nc.Cols.Add(oc.Cols(j))
                Next
                nc.Col = oc.Col
                For j As Integer = 0 To oc.Cols2.Count - 1
                    nc.Cols2.Add(oc.Cols2(j))
                Next
                nc.Figure = oc.Figure
                nc.Figure2 = oc.Figure2
                nc.FlagColIndex = oc.FlagColIndex
                ' Type is cast by underlying value to CalcType, so both enums must use the same
                ' numbering.
                nc.Type = CType(oc.Type, CalcType)
                g.Calc.Add(nc)
            Next

            '--- Rules ---
            For i As Integer = 0 To .PHRules.Count - 1
                g.PHRules.Add(CType(ConvertFromOldRule(.PHRules(i)), Rule))
            Next
            For i As Integer = 0 To .Rules.Count - 1
                g.Rules.Add(CType(ConvertFromOldRule(.Rules(i)), Rule))
            Next

        End With

        ' The returned Group has no link back to OldGroup except for values that were assigned by
        ' reference.
        Return g
    End Function

#End Region


End Module
End Namespace
