' Translates pay-group rule data between the older clGroups types and the ObsaTo.Core types.
' ConvertFromOldRule builds a new Rule field by field, creating a fresh Except for each old
' exception and copying the non-working-day list into a resized array. ConvertToOldPayGroupsFormat
' goes the other way for a whole PayGroups set, passing each group to ConvertToOldPayGroupFormat
' and carrying the future group only when its start date is flagged as set.
Imports System.ServiceModel


Namespace WelroDex.PayGroupUtilsv2_0
Partial Public Module modAPIPayGroupv2_0
    Public Function ConvertFromOldRule(ByVal OldRule As clGroups.clRule) As ObsaTo.Core.Rule
        Dim Rule As ObsaTo.Core.Rule
        Dim count, a As Integer
        Dim Exceptions As ObsaTo.Core.Except
        Dim Excep As clGroups.clExcept, i As Integer
        Dim RULE_e As clGroups.clRule

        Rule = New ObsaTo.Core.Rule
        With Rule

            RULE_e = OldRule

            .Col = RULE_e.Col


            ' With no exceptions the upper bound is -1, so the loop body never runs and .Excep
            ' keeps whatever the new Rule started with.
            count = RULE_e.Excep.Count - 1
            For a = 0 To count

                Exceptions = New ObsaTo.Core.Except

                Excep = RULE_e.Excep.Item(a)

                Exceptions.AddAlso = Excep.AddAlso
                Exceptions.Col = Excep.Col
                Exceptions.Hours = Excep.Hours
                Exceptions.Hours2 = Excep.Hours2

                ' Times carry only hour and minute; when the old time is Nothing the new exception
                ' keeps its default time.
                If Not Excep.Time Is Nothing Then
                    Exceptions.Time.Hour = Excep.Time.Hour
                    Exceptions.Time.Minute = Excep.Time.Minute
                End If

                If Not Excep.Time2 Is Nothing Then
                    Exceptions.Time2.Hour = Excep.Time2.Hour
                    Exceptions.Time2.Minute = Excep.Time2.Minute
                End If

                Exceptions.Type = Excep.Type

                Excep = Nothing

                .Excep.Add(Exceptions)
            Next

            .IncludeOT = RULE_e.IncludeOT

            ' An empty NADays list gives ReDim an upper bound of -1, which yields a zero-length
            ' array.
            ReDim .NADays(RULE_e.NADays.Count - 1)

            Dim DayCount As Integer = RULE_e.NADays.Count - 1

            For i = 0 To DayCount
                .NADays(i) = RULE_e.NADays(i)
            Next

            .NotCore = RULE_e.NotCore
            .OnlyCountInOT = RULE_e.OnlyCountInOT

            ' When the old rule has no span, the new rule keeps its default span.
            If RULE_e.Span Is Nothing = False Then
                .Span.StartTime.Hour = RULE_e.Span.StartTime.Hour
                .Span.StartTime.Minute = RULE_e.Span.StartTime.Minute
                .Span.EndTime.Hour = RULE_e.Span.EndTime.Hour
                .Span.EndTime.Minute = RULE_e.Span.EndTime.Minute
            End If

            .Subtract = RULE_e.Subtract
            .TimeType = RULE_e.TimeType

            RULE_e = Nothing

        End With


        Return Rule

    End Function

    Public Function ConvertToOldPayGroupsFormat(ByVal PayGroups As ObsaTo.Core.PayGroups) As clGroups
        Dim NewPayGroups As clGroups

        NewPayGroups = New clGroups

        With NewPayGroups
            .Current = ConvertToOldPayGroupFormat(PayGroups.Current)
            If PayGroups.FutureFullPayPeriodStartDate.Set Then
                .UseFuture = True
            End If
            ' Future and its start date are copied only when UseFuture is true, which the check
            ' above sets when the future start date is marked as set.
            If .UseFuture Then
                .Future = ConvertToOldPayGroupFormat(PayGroups.Future)
                .FutureFullPayPeriodStartDate = PayGroups.FutureFullPayPeriodStartDate.Value
            End If
        End With


        Return NewPayGroups

    End Function
 
End Module
End Namespace
