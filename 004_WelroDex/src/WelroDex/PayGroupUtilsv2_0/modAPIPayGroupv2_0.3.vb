' Holds pay group helpers: one scans a group's calculations for any fixed, salaried or public
' holiday type, one works out an hourly rate from a base rate, a multiplier and the group's casual
' loading settings, and one builds a format 2_0 pay group set from a format 1_0 one. Each function
' reads only its arguments and returns a value, so the functions need no order of calls and share
' no state.
Imports ObsaTo.Core
Imports System.Runtime.CompilerServices
Imports _2_0v = ObsaTo.Core
Namespace WelroDex.PayGroupUtilsv2_0
'''<summary>
''' usage: <c><see cref="modAwardWageCalculation_1_0"/></c>
'''</summary>
Partial Public Module modAPIPayGroupv2_0
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Function UsesFixedHours(ByVal Group As Group) As Boolean
        ' The loop returns True at the first calculation whose type is in the first case list.
        ' Calculations of any other type are passed over, so a group with no calculations, or with
        ' only other types, gives False.
        For j As Integer = 0 To Group.Calc.count - 1
            Select Case Group.Calc(j).Type
                Case _2_0v.CalcType.Fixed_each_day_plus_roles_at _
                    , _2_0v.CalcType.Fixed_each_week_plus_roles_at _
                    , _2_0v.CalcType.Fixed_each_fortnight_plus_roles_at _
                    , _2_0v.CalcType.Fixed_each_day_at_an_amount_specified_per_employee_less_roles _
                    , _2_0v.CalcType.Fixed_each_week_at_an_amount_specified_per_employee_less_roles _
                    , _2_0v.CalcType.Fixed_each_fortnight_at_an_amount_specified_per_employee_less_roles _
                    , _2_0v.CalcType.Fixed_each_day_at_an_amount_specified_per_employee_plus_roles _
                    , _2_0v.CalcType.Fixed_each_week_at_an_amount_specified_per_employee_plus_roles _
                    , _2_0v.CalcType.Fixed_each_fortnight_at_an_amount_specified_per_employee_plus_roles _
                    , _2_0v.CalcType.Fixed_each_day_less_roles_at _
                    , _2_0v.CalcType.Fixed_each_week_less_roles_at _
                    , _2_0v.CalcType.Fixed_each_fortnight_less_roles_at _
                    , _2_0v.CalcType.Add_this_to_each_public_holiday_worked _
                    , _2_0v.CalcType.Salaried_weekly _
                    , _2_0v.CalcType.Salaried_fortnightly _
                    , _2_0v.CalcType.Add_this_to_each_public_holiday_not_worked
                    Return True
                ' These types are named so it is plain they are not counted; they fall through
                ' exactly like unlisted types.
                Case _2_0v.CalcType.Add_this_to_each_day_worked _
                   , _2_0v.CalcType.Add_this_to_each_week_worked _
                   , _2_0v.CalcType.Add_this_to_each_fortnight_worked _
                   , _2_0v.CalcType.Set_to_be_all_hours_excluding_overtime _
                   , _2_0v.CalcType.Set_to_be_all_hours_including_overtime _
                   , _2_0v.CalcType.Add_a_unit_to_each_day_worked_over_this_many_hours_straight _
                   , _2_0v.CalcType.Add_a_unit_to_each_day_with_broken_shifts_spanning _
                   , _2_0v.CalcType.Compare_and_zero_least_expensive_columns _
                   , _2_0v.CalcType.Compare_and_zero_most_expensive_columns _
                   , _2_0v.CalcType.Compare_penalties_and_alt_rates_in_a_role_with_columns_and_zero_least_expensive _
                   , _2_0v.CalcType.Compare_penalties_and_alt_rates_in_a_role_with_columns_and_zero_most_expensive _
                   , _2_0v.CalcType.Add_this_to_each_day_worked_over_this_many_hours_straight _
                   , _2_0v.CalcType.Add_this_to_each_day_worked_over_this_many_hours_with_no_break_in_day
                    'nothing to do
            End Select
        Next
        Return False
    End Function
    ''' <summary>
    ''' Returns the value of <paramref name="BaseRate"/> after modifying by the appropriate casual loading of the <paramref name="Group"/>
    ''' </summary>
    ''' <param name="NoCasLoadApplicToCol">Set True for columns which nominally have against-the-norm </param>
    ''' <history>
    ''' 27-7-09 Problem: When using Multiply, pay line rate would use incorrect calc (using loading percentage already added in)
    ''' </history>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Function GetHourlyRateLoadedAndMultiplied(ByVal Group As Group, ByVal BaseRate As Single, ByVal Multiplier As Single, ByVal NoCasLoadApplicToCol As Boolean) As Single
        ' When the group uses no casual loading, the rate is only multiplied, as at the final
        ' branch.
        If Group.CasLoad.Use Then
            If NoCasLoadApplicToCol Then
                Return BaseRate * Multiplier
            Else
                ' InBase means BaseRate already holds the loading, so s strips it out: with
                ' Percent 25 and BaseRate 12.5, s is 12.5 * 100 / 125 = 10.
                If Group.CasLoad.InBase Then
                    Dim s As Single = BaseRate * 100 / (100 + Group.CasLoad.Percent)
                    If Group.CasLoad.AddToCalc Then
                        ' The loading is added to the multiplier rather than compounded: with s
                        ' 10, Multiplier 1.5 and Percent 25, the result is 10 * 1.75 = 17.5.
                        Return s * (Multiplier + Group.CasLoad.Percent / 100)
                    Else
                        If Group.CasLoad.BeforeCalc Then
                            Return BaseRate * Multiplier
                        Else
                            ' A multiplier of 1 keeps the loaded base rate, while any other
                            ' multiplier applies to the unloaded rate s, so the loading survives
                            ' only at ordinary time. IIf works out both branches before choosing
                            ' one.
                            Return CSng(IIf(Multiplier = 1, BaseRate, s * Multiplier))
                        End If
                    End If
                Else
                    ' The loading is not in BaseRate here, so c adds it: BaseRate 10 with Percent
                    ' 25 gives c = 12.5.
                    Dim c As Single = BaseRate * (100 + Group.CasLoad.Percent) / 100
                    If Group.CasLoad.AddToCalc Then
                        ' A zero multiplier gives 0 rather than BaseRate * Percent / 100, so a
                        ' zero-rated column carries no loading.
                        If Multiplier = 0 Then Return 0
                        Return BaseRate * (Multiplier + Group.CasLoad.Percent / 100)
                    Else
                        If Group.CasLoad.BeforeCalc Then
                            Return c * Multiplier
                        Else
                            ' This mirrors the InBase case: a multiplier of 1 pays the loaded rate
                            ' c, and any other multiplier pays the unloaded BaseRate times the
                            ' multiplier.
                            Return CSng(IIf(Multiplier = 1, c, BaseRate * Multiplier))
                        End If
                    End If
                End If
            End If
        Else
            Return BaseRate * Multiplier 'its used, not caslod method.
        End If
    End Function

#Region "Convert from format 1_0 to format 2_0"
    <MethodImpl(MethodImplOptions.NoInlining)>
    Public Function ConvertFromOldPayGroupsFormat(ByVal OldPayGroups As clGroups) As ObsaTo.Core.PayGroups
        ' The current group is always converted, while the future group and its start date are
        ' copied only when the old set says the future group is in use.
        Dim NewPayGroups As New ObsaTo.Core.PayGroups
        With NewPayGroups

            'current group
            .Current = ConvertFromOldPayGroupFormat(OldPayGroups.Current)

            'future group
            .FutureFullPayPeriodStartDate.Set = OldPayGroups.UseFuture
            ' When UseFuture is False, Future is left as the new PayGroups object sets it, and the
            ' start date is marked not set.
            If OldPayGroups.UseFuture Then
                .Future = ConvertFromOldPayGroupFormat(OldPayGroups.Future)
                .FutureFullPayPeriodStartDate.Value = OldPayGroups.FutureFullPayPeriodStartDate
            End If
        End With
        Return NewPayGroups
    End Function

#End Region
End Module
End Namespace
