' Looks up and stores hourly pay rates for a pay level, held per split name in a current set and a
' future set, where an age-based level keeps one rate and one mapping string per age band.
' GetHourlyRate picks the set from ForFuture, checks that the split exists and hands it to
' BaseHourlyRateAtAge, which turns an age into a slot from 0 to 7. SetHourlyRate writes a value
' and mapping into the same slot, so reading and writing must keep the same age-to-slot rule.
' GetPayLevelItemKey only packs the three identifying strings into a PayLevelItemKey.
Imports ObsaTo.Core

Namespace WelroDex.PayDetailsUtilsv2_0._PayLevels
Public Module modAPIPayLevels

    ''' <summary>
    ''' Create and return a key for the PayLevels structure.
    ''' </summary>
    ''' <param name="StaffPayLevel">Staff Pay Level</param>
    ''' <param name="StaffPayGroup">Staff Pay Group</param>
    ''' <param name="Batch">Batch</param>
    Public Function GetPayLevelItemKey(StaffPayLevel As String,
                                       StaffPayGroup As String,
                                       Batch As String) As PayLevelItemKey

        ' No validation or trimming is done, so empty or Nothing strings go into the key exactly
        ' as given.
        Dim Result As PayLevelItemKey = New PayLevelItemKey With {.Batch = Batch,
                                                                  .Name = StaffPayLevel,
                                                                  .PayGroup = StaffPayGroup}

        Return Result

    End Function

    ''' <summary>
    ''' Returns an hourly rate given an age and split, including overrides
    ''' </summary>
    Public Function GetHourlyRate(PayLevelItem As PayLevelItem,
                                  Age As Integer,
                                  SplitName As String,
                                  ForFuture As Boolean,
                                  ByRef outUseEmpRate As Boolean,
                                  ByRef outMapping As String) As Single

        ' Reset first so that every early return of 0 reports False; outMapping is left as passed
        ' in on those paths.
        outUseEmpRate = False

        ' A missing item, or a split name absent from the chosen set, yields a rate of 0 rather
        ' than an error.
        If PayLevelItem IsNot Nothing Then

            If ForFuture Then
                If PayLevelItem.FutureRatesBySplit.ContainsKey(SplitName) Then
                    outUseEmpRate = PayLevelItem.FutureRatesBySplit.Item(SplitName).UseEmpRate
                    'PEL-72: Less than min uses AgeBasedMin of 14 yrs hourly rate
                    Return BaseHourlyRateAtAge(PayLevelItem.FutureRatesBySplit.Item(SplitName), Age, PayLevelItem.IsAgeBased, outMapping)
                Else
                    Return 0
                End If
            Else
                If PayLevelItem.RatesBySplit.ContainsKey(SplitName) Then
                    outUseEmpRate = PayLevelItem.RatesBySplit.Item(SplitName).UseEmpRate
                    'PEL-72: Less than min uses AgeBasedMin of 14 yrs hourly rate
                    Return BaseHourlyRateAtAge(PayLevelItem.RatesBySplit.Item(SplitName), Age, PayLevelItem.IsAgeBased, outMapping)
                Else
                    Return 0
                End If
            End If

        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Slot rule: 0 for age 14 and under and for any non-age-based level, Age - 14 for ages 15 to
    ''' 20 (age 17 gives slot 3), and 7 for 21 and over. AgeBasedHrlyRate and Mapping must therefore
    ''' hold at least eight entries.
    ''' </summary>
    Public Function BaseHourlyRateAtAge(ThisItem As PayLevelItemSplit, Age As Integer, IsAgeBased As Boolean, ByRef outMapping As String) As Single

        ' Allocated with eight slots, indices 0 to 7, only when absent.
        If ThisItem.AltBaseHrlyRate Is Nothing Then ThisItem.AltBaseHrlyRate = New Single(7) {}

        If IsAgeBased Then 'PEL-272
            If Age > 14 Then
                If Age >= 21 Then
                    'PEL-72: Less than min uses AgeBasedMin of 14 yrs hourly rate
                    BaseHourlyRateAtAge = ThisItem.AgeBasedHrlyRate(7)
                    outMapping = ThisItem.Mapping(7)
                Else
                    BaseHourlyRateAtAge = ThisItem.AgeBasedHrlyRate(Age - 14)
                    outMapping = ThisItem.Mapping(Age - 14)
                End If
                ' Leaving here keeps the slot-0 fallback below from overwriting the age-band
                ' result.
                Exit Function
            End If
        End If
        ' Also reached for non-age-based levels, so their single rate always lives in slot 0.
        BaseHourlyRateAtAge = ThisItem.AgeBasedHrlyRate(0) 'any other below age 15
        outMapping = ThisItem.Mapping(0)

    End Function


    ''' <summary>
    ''' Writes a (possible) new rate by age to a PayLevelItemSplit
    ''' </summary>
    Public Sub SetHourlyRate(ByRef PayLevelItem As PayLevelItem, 'PEL-72
                             Age As Integer,
                             SplitName As String,
                             ForFuture As Boolean,
                             UseEmpRate As Boolean,
                             Value As Single,
                             Mapping As String)
        If ForFuture Then
            ' Unlike GetHourlyRate there is no ContainsKey check, so a split name not already in
            ' the set fails on lookup instead of returning quietly.
            Dim ThisItem As PayLevelItemSplit = PayLevelItem.FutureRatesBySplit(SplitName)
            ThisItem.UseEmpRate = UseEmpRate
            If ThisItem.AltBaseHrlyRate Is Nothing Then ThisItem.AltBaseHrlyRate = New Single(7) {}
            ' Mirrors the slot rule in BaseHourlyRateAtAge, e.g. writing for age 30 and then
            ' reading for age 25 both use slot 7 and return the same value.
            If PayLevelItem.IsAgeBased Then
                If Age > 14 Then
                    If Age < 21 Then
                        ThisItem.AgeBasedHrlyRate(Age - 14) = Value
                        ThisItem.Mapping(Age - 14) = Mapping
                    Else
                        ThisItem.AgeBasedHrlyRate(7) = Value
                        ThisItem.Mapping(7) = Mapping
                    End If
                Else
                    ThisItem.AgeBasedHrlyRate(0) = Value
                    ThisItem.Mapping(0) = Mapping
                End If
            Else
                ' Non-age-based levels ignore Age and always overwrite slot 0.
                ThisItem.AgeBasedHrlyRate(0) = Value
                ThisItem.Mapping(0) = Mapping
            End If
        Else
            ' Same steps as the future branch, applied to the current rates.
            Dim ThisItem As PayLevelItemSplit = PayLevelItem.RatesBySplit(SplitName)
            ThisItem.UseEmpRate = UseEmpRate
            If ThisItem.AltBaseHrlyRate Is Nothing Then ThisItem.AltBaseHrlyRate = New Single(7) {}
            If PayLevelItem.IsAgeBased Then
                If Age > 14 Then
                    If Age < 21 Then
                        ThisItem.AgeBasedHrlyRate(Age - 14) = Value
                        ThisItem.Mapping(Age - 14) = Mapping
                    Else
                        ThisItem.AgeBasedHrlyRate(7) = Value
                        ThisItem.Mapping(7) = Mapping
                    End If
                Else
                    ThisItem.AgeBasedHrlyRate(0) = Value
                    ThisItem.Mapping(0) = Mapping
                End If
            Else
                ThisItem.AgeBasedHrlyRate(0) = Value
                ThisItem.Mapping(0) = Mapping
            End If
        End If

    End Sub

End Module
End Namespace
