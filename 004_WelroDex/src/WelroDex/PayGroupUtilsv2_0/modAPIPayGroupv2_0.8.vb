' Builds an old-format clGroups.clGroup from a Core.Group, so that group settings held in the
' newer model can be given to code that expects the older classes. ConvertToOldGroupFormat walks
' the source section by section: accruals, auto-ins, calcs, casual loading, minimum engagement,
' shift breaks, overtime, public holiday rules and group rules. For each section it creates old
' objects or fills existing ones, copying values across. Plain rule lists are passed one element
' at a time to ConvertToOldRule, while overtime rules are rebuilt inline, and the filled group is
' returned.
Imports ObsaTo
Imports ObsaTo.Core

Namespace WelroDex.PayGroupUtilsv2_0
Partial Module modAPIPayGroupv2_0

    '-----------------------------------------------
    'CONVERT NEW GROUP FORMAT --> OLD (version < 2.2 & API version < 2.0)
    '-----------------------------------------------

    Function ConvertToOldGroupFormat(ByVal Group As Core.Group) As clGroups.clGroup

        'CONVERTS TO CLROSTER CLASSES THAT PRECEDE v2.2
        Dim g = New clGroups.clGroup
        ' pg is the same instance as Group, not a copy. Group must not be Nothing, because the
        ' first read of pg.Accruals would throw.
        Dim pg As Core.Group = Group

        Dim x As Integer

        'Accruals >>

        For x = 0 To pg.Accruals.Count - 1

            ' Each accrual becomes its own new clAccrual, appended in source order. An empty
            ' Accruals list runs the loop zero times and adds nothing.
            Dim pgAcc As Core.Accrual = pg.Accruals(x)
            Dim clAcc As New clGroups.clAccrual

            With clAcc
                .AllowNegativeBalance = pgAcc.AllowNegBal
                .Basis = pgAcc.Basis
                .AccrueDay = pgAcc.AccrueDay
                .AccrueMonth = pgAcc.AccrueMonth
                .Minutes = pgAcc.Minutes
                .Name = pgAcc.Name
                .NegativeBalanceValue = pgAcc.NegBalValue
                .NoPromptOnNegativeBalance = pgAcc.NoPromptOnNegBal
                .AddTSCol = pgAcc.AddTSCol
                .MaxMins = pgAcc.MaxMins
                ' StateWeeks is copied state by state, mapping each Core State value to the
                ' matching old States value. A state left off this list would keep whatever the
                ' new clAccrual held after construction.
                .StateWeeks(States.AAT) = pgAcc.StateWeeks(State.AAT)
                .StateWeeks(States.ACT) = pgAcc.StateWeeks(State.ACT)
                .StateWeeks(States.NSW) = pgAcc.StateWeeks(State.NSW)
                .StateWeeks(States.NT) = pgAcc.StateWeeks(State.NT)
                .StateWeeks(States.QLD) = pgAcc.StateWeeks(State.QLD)
                .StateWeeks(States.SA) = pgAcc.StateWeeks(State.SA)
                .StateWeeks(States.TAS) = pgAcc.StateWeeks(State.TAS)
                .StateWeeks(States.VIC) = pgAcc.StateWeeks(State.VIC)
                .StateWeeks(States.WA) = pgAcc.StateWeeks(State.WA)
            End With

            g.Accruals.Add(clAcc)

        Next

        'auto ins >>

        With pg.AutoIns
            ' AutoIns, CasLoad, MinEngage and the OT sub-objects are written into objects that g
            ' already holds. A new clGroup must therefore create them, or these assignments throw.
            g.AutoIns.Mins = .Mins
            g.AutoIns.OverMins = .OverMins
            g.AutoIns.Type = .Type
            g.AutoIns.Use = .Use
        End With

        'Calcs >>

        For Y = 0 To pg.Calc.Count - 1

            Dim Calc As Core.Calc = pg.Calc(Y)
            Dim cCalc As New clGroups.clCalc

            With cCalc
                .ByDay = Calc.ByDay
                .Col = Calc.Col

                ' Cols and Cols2 are appended element by element into the new calc's own lists, in
                ' source order.
                For Z = 0 To Calc.Cols.Count - 1
                    .Cols.Add(Calc.Cols(Z))
                Next

                For Z = 0 To Calc.Cols2.Count - 1
                    .Cols2.Add(Calc.Cols2(Z))
                Next

                .Figure = Calc.Figure
                .Figure2 = Calc.Figure2
                .FlagColIndex = Calc.FlagColIndex
                .Type = Calc.Type

            End With

            g.Calc.Add(cCalc)

        Next

        'CASUAL LOADING >>

        Dim digm As Core.CasLoad = pg.CasLoad

        With digm
            g.CasLoad.AddToCalc = .AddToCalc
            g.CasLoad.BeforeCalc = .BeforeCalc
            g.CasLoad.InBase = .InBase
            g.CasLoad.Percent = .Percent
            g.CasLoad.Use = .Use
        End With

        'min engagement >>

        g.MinEngage.MinsOnDay = pg.MinEngage.MinsOnDay
        g.MinEngage.MinsOnPH = pg.MinEngage.MinsOnPH

        'shift breaks >>

        g.BreakBetweenShifts = pg.MinShiftBreak.Use
        ' The old format has no MinShiftBreak object, so its Use, HrsMin and HrsMax map onto three
        ' flat fields of the group.
        g.BreakBetweenShiftsFirstHour = pg.MinShiftBreak.HrsMin
        g.BreakBetweenShiftsSecondHour = pg.MinShiftBreak.HrsMax

        g.PHHoursDoNotCountAsWorked = pg.PHHoursDoNotCountAsWorked

        g.Name = pg.Name

        g.NotToPayroll = pg.NotToPayroll

        'OT >>

        Dim ot As Core.OT = pg.OT

        With ot

            'max starts >>

            g.OT.MaxStarts.PerWeek = .MaxStarts.PerWeek
            g.OT.MaxStarts.AllowBal = .MaxStarts.AllowBal

            g.OT.AfterStartTime.Use = .AfterStartTime.Use
            g.OT.AfterStartTime.Minutes = .AfterStartTime.Minutes

            g.OT.DailyOTDoesNotContributeToWeeklyLimit = .DailyOTDoesNotContributeToWeeklyLimit

            'mins 2 week >>
            g.OT.AftMins2Wk = .AftMins2Wk
            g.OT.AftMins4Wk = .AftMins4Wk
            g.OT.AftMins8Wk = .AftMins8Wk

            g.OT.AftMinsFN = .AftMinsFN

            g.OT.AftMinsWk = .AftMinsWk
            g.OT.AftMinsWk2 = .AftMinsWk2

            g.OT.CalcOTFromDayIndex = .CalcOTFromDayIndex

            With .Alloc
                ' The old Alloc keeps AftMins, Col, ColAftMins and NextDay on itself, so these are
                ' taken from the new Alloc.Standard and flattened onto it. Only the critical-time
                ' fields below go into the old Alloc.Standard.
                g.OT.Alloc.AftMins = .Standard.AftMins
                g.OT.Alloc.Col = .Standard.Col
                g.OT.Alloc.ColAftMins = .Standard.ColAftMins
                g.OT.Alloc.NextDay = .Standard.NextDay

                'std >>

                With .Standard
                    g.OT.Alloc.NextDay = .NextDay
                    g.OT.Alloc.Standard.ColAftCritTime = .ColAftCritTime
                    g.OT.Alloc.Standard.UseCritTime = .UseCritTime
                    ' CritTime is replaced only when the source has one, and only its hour and
                    ' minute are kept. For example, 17:30 becomes clTime(17, 30). When the source
                    ' value is Nothing, the old field keeps its value from construction.
                    If Not .CritTime Is Nothing Then g.OT.Alloc.Standard.CritTime =
                        New clTime(.CritTime.Hour,
                                   .CritTime.Minute)
                End With

                g.OT.Alloc.PerPay = .PerPay
                g.OT.Alloc.PerWeek = .PerWeek

                'publicholidays >>

                With .PH
                    g.OT.Alloc.PH.AftMins = .AftMins
                    g.OT.Alloc.PH.Col = .Col
                    g.OT.Alloc.PH.ColAftCritTime = .ColAftCritTime
                    ' Only the public holiday ColAftMins turns Nothing into an empty string. The
                    ' Saturday and Sunday copies below pass the value through unchanged.
                    g.OT.Alloc.PH.ColAftMins = If(.ColAftMins Is Nothing, "", .ColAftMins)
                    If Not .CritTime Is Nothing Then g.OT.Alloc.PH.CritTime =
                        New clTime(.CritTime.Hour,
                                   .CritTime.Minute)
                    g.OT.Alloc.PH.Use = .Use
                    g.OT.Alloc.PH.UseCritTime = .UseCritTime
                End With

                'sat >>

                With .Sat
                    g.OT.Alloc.Sat.AftMins = .AftMins
                    g.OT.Alloc.Sat.Col = .Col
                    g.OT.Alloc.Sat.ColAftCritTime = .ColAftCritTime
                    g.OT.Alloc.Sat.ColAftMins = .ColAftMins
                    If Not .CritTime Is Nothing Then g.OT.Alloc.Sat.CritTime =
                        New clTime(.CritTime.Hour,
                                   .CritTime.Minute)
                    g.OT.Alloc.Sat.Use = .Use
                    g.OT.Alloc.Sat.UseCritTime = .UseCritTime
                End With

                'sun >>

                With .Sun
                    g.OT.Alloc.Sun.AftMins = .AftMins
                    g.OT.Alloc.Sun.Col = .Col
                    g.OT.Alloc.Sun.ColAftCritTime = .ColAftCritTime
                    g.OT.Alloc.Sun.ColAftMins = .ColAftMins
                    If Not .CritTime Is Nothing Then g.OT.Alloc.Sun.CritTime =
                        New clTime(.CritTime.Hour,
                                   .CritTime.Minute)
                    g.OT.Alloc.Sun.Use = .Use
                    g.OT.Alloc.Sun.UseCritTime = .UseCritTime
                End With

            End With

            g.OT.AllowOverride = .AllowOverride
            g.OT.OverSecondMins = .OverSecondMins
            g.OT.MaxIsPerShift = .MaxIsPerShift

            'ph rules 
            With .PHRules
                g.OT.PHRules.AfterMins = .AfterMins

                ' A span is rebuilt from its start and end hour and minute, so 22:00 to 06:00
                ' gives clPeriod(22, 0, 6, 0). With no source span, the old Span is left as
                ' constructed.
                If Not .Span Is Nothing Then g.OT.PHRules.Span =
                    New clPeriod(.Span.StartTime.Hour,
                                 .Span.StartTime.Minute,
                                 .Span.EndTime.Hour,
                                 .Span.EndTime.Minute)

                g.OT.PHRules.TimeType = .TimeType

                g.OT.PHRules.UseSpan = .UseSpan
            End With

            With .Advanced

                'PH rules for advanced alloc >>

                For Z = 0 To .PHRules.Count - 1
                    ' Advanced PH rules and advanced rules are each converted by ConvertToOldRule
                    ' and appended in source order.
                    g.OT.AdvancedAlloc.PHRules.Add(ConvertToOldRule(.PHRules(Z)))
                Next

                'rules for advanced alloc >>

                For Z = 0 To .Rules.Count - 1
                    g.OT.AdvancedAlloc.Rules.Add(ConvertToOldRule(.Rules(Z)))
                Next

                g.OT.AdvancedAlloc.Use = .Use
                g.OT.AdvancedAlloc.UsePHRules = .UsePHRules
            End With

            'rules >>

            For Z = 0 To .Rules.Count - 1

                ' Overtime rules are rebuilt inline as clOTRule objects rather than going through
                ' ConvertToOldRule, one new object per source rule.
                Dim otRule As Core.OTRule = .Rules(Z)
                Dim clRule As New clGroups.clOTRule

                With clRule
                    .AfterMins = otRule.AfterMins
                    .AfterMinsNoBreak = otRule.AfterMinsNoBreak

                    ' NADays becomes a fresh Boolean array whose upper bound is Count - 1. Seven
                    ' source entries give indices 0 to 6, and zero entries give an empty array
                    ' rather than Nothing.
                    .NADays = New Boolean(otRule.NADays.Count - 1) {}
                    For W = 0 To otRule.NADays.Count - 1
                        .NADays(W) = otRule.NADays(W)
                    Next

                    ' Span and StartsAfter are replaced only when present. Like the other times,
                    ' they keep hour and minute only.
                    If Not otRule.Span Is Nothing Then .Span =
                        New clPeriod(otRule.Span.StartTime.Hour,
                                     otRule.Span.StartTime.Minute,
                                     otRule.Span.EndTime.Hour,
                                     otRule.Span.EndTime.Minute)

                    If Not otRule.StartsAfter Is Nothing Then .StartsAfter =
                        New clTime(otRule.StartsAfter.Hour,
                                   otRule.StartsAfter.Minute)

                    .TimeType = otRule.TimeType
                    .UseSpan = otRule.UseSpan
                    .UseStartsAfter = otRule.UseStartsAfter
                    .MinsBetweenShiftsLessThan = otRule.MinsBetweenShiftsLessThan
                End With

                g.OT.Rules.Add(clRule)

            Next

            ' Non-roster hours settings map to two flat fields on the old OT object,
            ' FromNonRosterHours and NonRosterHoursRole.
            g.OT.FromNonRosterHours = .NonRosterHrs.Use
            g.OT.NonRosterHoursRole = .NonRosterHrs.Role

            g.OT.Use = .Use

        End With

        'ph rules >>

        For Z = 0 To pg.PHRules.Count - 1
            ' Group-level PH rules and group rules also go through ConvertToOldRule and are
            ' appended to the old lists in source order.
            g.PHRules.Add(ConvertToOldRule(pg.PHRules(Z)))
        Next

        'group rules >>

        For Z = 0 To pg.Rules.Count - 1
            g.Rules.Add(ConvertToOldRule(pg.Rules(Z)))
        Next

        g.ShowOnPayrollReports = pg.ShowOnPayrollReports
        g.UsePHRules = pg.UsePHRules

        ' Accruals, calcs and OT rules in the result are newly created old-format objects.
        ' Critical times, spans and StartsAfter that were Nothing in the source are left as the
        ' old constructors set them.
        Return g

    End Function

End Module
End Namespace
