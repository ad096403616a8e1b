Option Explicit On

Imports System.ServiceModel

Imports Renci.SshNet
Imports Renci.SshNet.Sftp

Imports WelroDex.clLoginSvc

Namespace WelroDex
Partial Public Class clsSiteFiles

#Region "Version 0 Methods"

#Region "Converters"

    ''' <summary>
    ''' Reads v1Group and writes only to objects it creates, so v1Group's own fields are not
    ''' reassigned here. Nested V1 members such as Columns, Groups, AutoIns, OT.Alloc.PH, CritTime
    ''' and Span are dereferenced with no Nothing checks. Any of them being Nothing raises a
    ''' NullReferenceException part-way through, and no partial result is returned.
    ''' </summary>
    Public Function _ConvertV0PayGroupToV2( _
     ByVal v1Group As clGroups.clPayGroup) As ObsaTo.Core.PayGroup
        ' Every list on the result is assigned a new List before it is filled. An empty V1
        ' collection therefore gives an empty, non-Nothing V2 list.
        Dim v2Group As New ObsaTo.Core.PayGroup
        With v2Group
            .Columns = New List(Of ObsaTo.Core.PayGroup.Column)
            Dim V2Cols As List(Of ObsaTo.Core.PayGroup.Column) = .Columns
            ' Columns are appended in V1 iteration order, so a column's position in the V2 list
            ' matches its position in the V1 list. Any column-index fields copied later, such as
            ' Calc.Col or FlagColIndex, keep pointing at the same column.
            For Each colV1 As clGroups.clColumn In v1Group.Columns
                Dim col2 As ObsaTo.Core.PayGroup.Column = _ConvertV0PayGroupColumnToV2(colV1)
                V2Cols.Add(col2)
            Next
            ' V2Cols is only a local alias of .Columns. Clearing it drops the alias, and the
            ' filled list stays on v2Group.
            V2Cols = Nothing

            .DSTOpt = v1Group.DSTOpt
            ' Flags goes through Clone rather than a plain assignment, the same as Calc.Cols and
            ' Cols2 below, unlike the scalar fields copied around it.
            .Flags = Clone(v1Group.Flags)
            .TwoWkOTStart = v1Group.TwoWkOTStart
            .FourWkOTStart = v1Group.FourWkOTStart
            .EightWkOTStart = v1Group.EightWkOTStart
            .Groups = New List(Of ObsaTo.Core.Group)
            ' Inside the nested With blocks, a leading dot binds to the innermost open With. After
            ' an inner block ends, .Accruals, .Calc and similar calls resolve to grpV2 again, and
            ' .Groups.Add further down resolves to v2Group.
            For Each grpV1 As clGroups.clGroup In v1Group.Groups
                Dim grpV2 As New ObsaTo.Core.Group

                With grpV2
                    'accruals
                    .Accruals = New List(Of ObsaTo.Core.Accrual)
                    ' Accruals are appended in V1 order. The V1 fields AllowNegativeBalance,
                    ' NegativeBalanceValue and NoPromptOnNegativeBalance go to the shorter V2
                    ' names AllowNegBal, NegBalValue and NoPromptOnNegBal.
                    For Each accrV1 As clGroups.clAccrual In grpV1.Accruals
                        Dim v2Accr As New ObsaTo.Core.Accrual

                        With v2Accr
                            .AllowNegBal = accrV1.AllowNegativeBalance
                            .Basis = accrV1.Basis
                            .AccrueDay = accrV1.AccrueDay
                            .AccrueMonth = accrV1.AccrueMonth
                            .Minutes = accrV1.Minutes
                            .Name = accrV1.Name
                            .NegBalValue = accrV1.NegativeBalanceValue
                            .NoPromptOnNegBal = accrV1.NoPromptOnNegativeBalance
                            .AddTSCol = accrV1.AddTSCol
                            .MaxMins = accrV1.MaxMins

                            ' StateWeeks is not assigned a new object here. The With block
                            ' therefore relies on a freshly constructed Accrual already holding
                            ' one; if it is Nothing, this line throws.
                            With .StateWeeks
                                ' The V1 array is read from index 1 to 9 in the order the states
                                ' are listed here. For example, accrV1.StateWeeks(3) becomes the
                                ' NSW entry and StateWeeks(9) the WA entry. Reordering these lines
                                ' would silently swap state values.
                                .Item(ObsaTo.Core.State.AAT) = accrV1.StateWeeks(1)
                                .Item(ObsaTo.Core.State.ACT) = accrV1.StateWeeks(2)
                                .Item(ObsaTo.Core.State.NSW) = accrV1.StateWeeks(3)
                                .Item(ObsaTo.Core.State.NT) = accrV1.StateWeeks(4)
                                .Item(ObsaTo.Core.State.QLD) = accrV1.StateWeeks(5)
                                .Item(ObsaTo.Core.State.SA) = accrV1.StateWeeks(6)
                                .Item(ObsaTo.Core.State.TAS) = accrV1.StateWeeks(7)
                                .Item(ObsaTo.Core.State.VIC) = accrV1.StateWeeks(8)
                                .Item(ObsaTo.Core.State.WA) = accrV1.StateWeeks(9)

                            End With

                        End With

                        ' This .Accruals binds to grpV2 because the With v2Accr block has closed,
                        ' so the accrual lands in the group being built.
                        .Accruals.Add(v2Accr)

                    Next

                    'auto ins
                    .AutoIns = New ObsaTo.Core.AutoIns

                    ' Mins, OverMins, Type and Use are copied as-is from grpV1.AutoIns, so
                    ' grpV1.AutoIns must not be Nothing.
                    With .AutoIns
                        .Mins = grpV1.AutoIns.Mins
                        .OverMins = grpV1.AutoIns.OverMins
                        .Type = grpV1.AutoIns.Type
                        .Use = grpV1.AutoIns.Use

                    End With

                    'calcs
                    .Calc = New List(Of ObsaTo.Core.Calc)
                    ' The V1 order of calcs is kept, which matters if the V2 calc engine applies
                    ' calculations in list order.
                    For Each calcV1 As clGroups.clCalc In grpV1.Calc
                        Dim calcV2 As New ObsaTo.Core.Calc
                        With calcV2

                            .ByDay = calcV1.ByDay
                            .Col = calcV1.Col
                            ' Cols and Cols2 are copied through Clone, while Col and FlagColIndex
                            ' are plain value copies.
                            .Cols = Clone(calcV1.Cols)
                            .Cols2 = Clone(calcV1.Cols2)
                            .Figure = calcV1.Figure
                            .Figure2 = calcV1.Figure2
                            .FlagColIndex = calcV1.FlagColIndex
                            .Type = calcV1.Type

                        End With

                        ' Appends to grpV2.Calc, not to calcV2, because the With calcV2 block has
                        ' already ended.
                        .Calc.Add(calcV2)

                    Next

                    'casual loading
                    .CasLoad = New ObsaTo.Core.CasLoad
                    ' All five casual loading settings are copied directly from grpV1.CasLoad.
                    With .CasLoad
                        .AddToCalc = grpV1.CasLoad.AddToCalc
                        .BeforeCalc = grpV1.CasLoad.BeforeCalc
                        .InBase = grpV1.CasLoad.InBase
                        .Percent = grpV1.CasLoad.Percent
                        .Use = grpV1.CasLoad.Use
                    End With

                    'min engage
                    .MinEngage = New ObsaTo.Core.MinEngage
                    With .MinEngage
                        .MinsOnDay = grpV1.MinEngage.MinsOnDay
                        .MinsOnPH = grpV1.MinEngage.MinsOnPH
                    End With

                    'min break
                    .MinShiftBreak = New ObsaTo.Core.MinShiftBreak

                    ' Name and NotToPayroll sit between the nested sections only because of how
                    ' the code is ordered. Moving these assignments within the With grpV2 block
                    ' does not change the result.
                    .Name = grpV1.Name
                    .NotToPayroll = grpV1.NotToPayroll

                    'ot
                    .OT = New ObsaTo.Core.OT
                    ' The week-based overtime thresholds (weekly, second weekly, fortnightly, 2-,
                    ' 4- and 8-week) are copied one to one. The pay group's own TwoWkOTStart,
                    ' FourWkOTStart, EightWkOTStart and Use flags are set separately on v2Group.
                    With .OT
                        .AftMins2Wk = grpV1.OT.AftMins2Wk
                        .AftMins4Wk = grpV1.OT.AftMins4Wk
                        .AftMins8Wk = grpV1.OT.AftMins8Wk
                        .AftMinsFN = grpV1.OT.AftMinsFN
                        .AftMinsWk = grpV1.OT.AftMinsWk
                        .AftMinsWk2 = grpV1.OT.AftMinsWk2
                        .CalcOTFromDayIndex = grpV1.OT.CalcOTFromDayIndex

                        'alloc
                        .Alloc = New ObsaTo.Core.Alloc
                        ' Four AllocDay objects are built: PH, Sat, Standard and Sun. Each gets
                        ' its own new CritTime, filled from the matching V1 day's Hour and Minute.
                        With .Alloc
                            .PerPay = grpV1.OT.Alloc.PerPay
                            .PerWeek = grpV1.OT.Alloc.PerWeek

                            'PH
                            .PH = New ObsaTo.Core.AllocDay
                            With .PH
                                .AftMins = grpV1.OT.Alloc.PH.AftMins
                                .Col = grpV1.OT.Alloc.PH.Col
                                .ColAftCritTime = grpV1.OT.Alloc.PH.ColAftCritTime
                                .ColAftMins = grpV1.OT.Alloc.PH.ColAftMins
                                ' A new Time is built and its Hour and Minute copied, rather than
                                ' assigning the V1 CritTime, because the V1 and V2 time objects
                                ' are different types.
                                .CritTime = New ObsaTo.Core.Time
                                With .CritTime
                                    .Hour = grpV1.OT.Alloc.PH.CritTime.Hour
                                    .Minute = grpV1.OT.Alloc.PH.CritTime.Minute

                                End With

                                .Use = grpV1.OT.Alloc.PH.Use
                                .UseCritTime = grpV1.OT.Alloc.PH.UseCritTime

                            End With

                            'Sat
                            .Sat = New ObsaTo.Core.AllocDay
                            With .Sat
                                .AftMins = grpV1.OT.Alloc.Sat.AftMins
                                .Col = grpV1.OT.Alloc.Sat.Col
                                .ColAftCritTime = grpV1.OT.Alloc.Sat.ColAftCritTime
                                .CritTime = New ObsaTo.Core.Time
                                With .CritTime
                                    .Hour = grpV1.OT.Alloc.Sat.CritTime.Hour
                                    .Minute = grpV1.OT.Alloc.Sat.CritTime.Minute
                                End With

                                .Use = grpV1.OT.Alloc.Sat.Use
                                .UseCritTime = grpV1.OT.Alloc.Sat.UseCritTime
                            End With

                            'Standard
                            .Standard = New ObsaTo.Core.AllocDay
                            With .Standard
                                .AftMins = grpV1.OT.Alloc.Standard.AftMins
                                .Col = grpV1.OT.Alloc.Standard.Col
                                .ColAftCritTime = grpV1.OT.Alloc.Standard.ColAftCritTime
                                .CritTime = New ObsaTo.Core.Time
                                With .CritTime
                                    .Hour = grpV1.OT.Alloc.Standard.CritTime.Hour
                                    .Minute = grpV1.OT.Alloc.Standard.CritTime.Minute
                                End With

                                .Use = grpV1.OT.Alloc.Standard.Use
                                .UseCritTime = grpV1.OT.Alloc.Standard.UseCritTime
                            End With

                            'Sun
                            .Sun = New ObsaTo.Core.AllocDay
                            With .Sun
                                .AftMins = grpV1.OT.Alloc.Sun.AftMins
                                .Col = grpV1.OT.Alloc.Sun.Col
                                .ColAftCritTime = grpV1.OT.Alloc.Sun.ColAftCritTime
                                .CritTime = New ObsaTo.Core.Time
                                With .CritTime
                                    .Hour = grpV1.OT.Alloc.Sun.CritTime.Hour
                                    .Minute = grpV1.OT.Alloc.Sun.CritTime.Minute
                                End With

                                .Use = grpV1.OT.Alloc.Sun.Use
                                .UseCritTime = grpV1.OT.Alloc.Sun.UseCritTime
                            End With

                        End With

                        .AllowOverride = grpV1.OT.AllowOverride
                        .OverSecondMins = grpV1.OT.OverSecondMins

                        'public holiday calc info
                        .PHRules = New ObsaTo.Core.OTPHRules
                        ' The public holiday span is rebuilt as a new Period with separate new
                        ' start and end Time objects. For example, a V1 span of 22:00 to 06:00
                        ' yields StartTime 22:00 and EndTime 06:00, with no validation that start
                        ' precedes end.
                        With .PHRules
                            .AfterMins = grpV1.OT.PHRules.AfterMins
                            .Span = New ObsaTo.Core.Period
                            With .Span
                                .EndTime = New ObsaTo.Core.Time
                                With .EndTime
                                    .Hour = grpV1.OT.PHRules.Span.EndTime.Hour
                                    .Minute = grpV1.OT.PHRules.Span.EndTime.Minute
                                End With

                                .StartTime = New ObsaTo.Core.Time
                                With .StartTime
                                    .Hour = grpV1.OT.PHRules.Span.StartTime.Hour
                                    .Minute = grpV1.OT.PHRules.Span.StartTime.Minute
                                End With
                            End With

                            .TimeType = grpV1.OT.PHRules.TimeType
                            .UseSpan = grpV1.OT.PHRules.UseSpan
                        End With

                        'rules
                        .Rules = New List(Of ObsaTo.Core.OTRule)
                        ' V2OTRules aliases .Rules on the OT object, so adding through it fills
                        ' OT.Rules. It is cleared after the loop, the same as V2Cols.
                        Dim V2OTRules As List(Of ObsaTo.Core.OTRule) = .Rules
                        ' Each OT rule's span and StartsAfter time are rebuilt field by field.
                        ' EndTime is created before StartTime, but each is filled in its own With
                        ' block, so the order of creation does not affect the values.
                        For Each rule As clGroups.clOTRule In grpV1.OT.Rules
                            Dim ruleV2 As New ObsaTo.Core.OTRule
                            With ruleV2
                                .AfterMins = rule.AfterMins
                                .AfterMinsNoBreak = rule.AfterMinsNoBreak
                                .NADays = rule.NADays
                                .Span = New ObsaTo.Core.Period
                                With .Span
                                    .EndTime = New ObsaTo.Core.Time
                                    .StartTime = New ObsaTo.Core.Time
                                    With .StartTime
                                        .Hour = rule.Span.StartTime.Hour
                                        .Minute = rule.Span.StartTime.Minute

                                    End With

                                    With .EndTime
                                        .Hour = rule.Span.EndTime.Hour
                                        .Minute = rule.Span.EndTime.Minute
                                    End With

                                End With

                                ' StartsAfter is always populated, even when UseStartsAfter is
                                ' False, so V2 consumers must check UseStartsAfter before using
                                ' it.
                                .StartsAfter = New ObsaTo.Core.Time
                                With .StartsAfter
                                    .Hour = rule.StartsAfter.Hour
                                    .Minute = rule.StartsAfter.Minute
                                End With

                                .TimeType = rule.TimeType
                                .UseSpan = rule.UseSpan
                                .UseStartsAfter = rule.UseStartsAfter

                            End With

                            V2OTRules.Add(ruleV2)

                        Next
                        V2OTRules = Nothing

                        .Use = grpV1.OT.Use

                    End With

                    .PHHoursDoNotCountAsWorked = grpV1.PHHoursDoNotCountAsWorked

                    'pubhol rules
                    .PHRules = New List(Of ObsaTo.Core.Rule)
                    ' Public holiday rules and ordinary rules both go through _ConvertV0RuleToV2,
                    ' so any change to rule conversion affects both lists.
                    For Each rule As clGroups.clRule In grpV1.PHRules
                        Dim ruleV2 As New ObsaTo.Core.Rule
                        ruleV2 = _ConvertV0RuleToV2(rule)

                        .PHRules.Add(ruleV2)

                    Next

                    'rules
                    .Rules = New List(Of ObsaTo.Core.Rule)
                    ' Ordinary rules are appended in V1 order after the public holiday rules have
                    ' been built. The two lists stay separate, and UsePHRules is copied below to
                    ' say which applies.
                    For Each rule As clGroups.clRule In grpV1.Rules
                        Dim ruleV2 As ObsaTo.Core.Rule = _ConvertV0RuleToV2(rule)

                        .Rules.Add(ruleV2)

                    Next

                    .ShowOnPayrollReports = grpV1.ShowOnPayrollReports
                    .UsePHRules = grpV1.UsePHRules

                End With

                ' Binds to v2Group.Groups because the With grpV2 block has closed. Groups keep
                ' their V1 order.
                .Groups.Add(grpV2)

            Next

            .KeepWrapOnDayIndex = v1Group.KeepWrapOnDayIndex
            .KeepWrapOnPubHols = v1Group.KeepWrapOnPubHols
            .KeepWrappedPenaltiesOnSameDay = v1Group.KeepWrappedPenaltiesOnSameDay

            'roles
            .Roles = New List(Of ObsaTo.Core.Role)
            ' Roles are converted one by one through _ConvertV0RoleToV2 and appended in V1 order
            ' through a local alias that is then cleared.
            Dim V2Roles As List(Of ObsaTo.Core.Role) = .Roles
            For Each roleV1 As clGroups.clRole In v1Group.Roles
                Dim roleV2 As ObsaTo.Core.Role = _ConvertV0RoleToV2(roleV1)
                V2Roles.Add(roleV2)
            Next
            V2Roles = Nothing

            ' The remaining pay-group-level options are plain value copies. They can be set in any
            ' order because none depends on another.
            .RoundAccrualsToDP = v1Group.RoundAccrualsToDP
            .Shifts24Hr = v1Group.Shifts24Hr
            .UseTwoWkOT = v1Group.UseTwoWkOT
            .UseFourWkOT = v1Group.UseFourWkOT
            .UseEightWkOT = v1Group.UseEightWkOT
        End With

        ' The returned PayGroup shares no V1 object references, apart from whatever Clone and the
        ' delegated converters return.
        Return v2Group

    End Function

#End Region

#End Region

End Class
End Namespace
