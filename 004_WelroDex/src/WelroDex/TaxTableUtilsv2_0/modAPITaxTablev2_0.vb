' Works out the whole-dollar PAYG amount to withhold from one weekly pay, and fills a
' TaxComponents record with the parts that make it up and the scales used.
' GetWeeklyWithholdingAmount is the only public entry point. A missing or overdue TFN goes
' straight to a flat no-TFN rate. Otherwise it picks a base amount from a coefficient scale, a
' flat rate or a bracket table. It then applies the Medicare spouse/family adjustment, the tax
' offset, any Medicare increase and loan repayments in that order. Every table lookup reads from
' the TaxTables instance passed in, and the private helpers share the same ByRef components
' record.
Imports ObsaTo.Core

Namespace WelroDex.TaxTableUtilsv2_0
Public Module modAPITaxTablev2_0

    Public Function GetWeeklyWithholdingAmount(TaxTables As TaxTables,
                                            TFNStatus As TFNStatus,
                                            PAYGClassification As PAYGClassification,
                                            PensionerStatus As PensionerStatus,
                                            DaysSinceEmployeeAdvisedDeclarationOrEnquiryIsLodged As Integer,
                                            TaxFreeThresholdClaimed As Boolean,
                                            ForeignResident As Boolean,
                                            HasLoan As Boolean,
                                            EmployerIsRegisteredWithATOToEmployWorkingHolidayMakers As Boolean,
                                            GrossWeeklyEarningsThisPay As Single,
                                            GrossEarningsThisFYToDate As Single,
                                            TaxOffsetClaimed As Integer,
                                            MedicareIncreasePercentage As Single,
                                            MedicareLevyVariation As MedicareLevyVariation,
                                            HasSpouse As Boolean,
                                            CombinedWeeklyIncomeWithSpouse As Single,
                                            DependentChildCount As Integer,
                                            ByRef outComponents As TaxComponents) As Integer

        ' The record is replaced on every call, so adjustments and scales from an earlier call
        ' never carry over into this result.
        outComponents = New TaxComponents
        Dim allowTaxReduction As Boolean

        Dim totalWithholdingAmount As Integer

        Dim appliesThresholdFamilyDependentChildCorrectedForReportingPeriod As Integer
        Dim extraChildCount As Integer

        Dim medicareScale As MedicareAdjustment
        Dim spouseScale As MedicareAdjustment

        Dim medicareThreshold As Single
        Dim medicareSurchargeRelevantMinValue As Integer
        Dim adjustedWeeklyEarnings As Single

        ' True only inside the 28-day window after the employee says a TFN application or enquiry
        ' is lodged. For example, 28 days gives True, and 29 days gives False, which sends the
        ' employee to the no-TFN rate.
        allowTaxReduction = (TFNStatus = TFNStatus.Employee_has_advised_application_or_enquiry_is_lodged AndAlso DaysSinceEmployeeAdvisedDeclarationOrEnquiryIsLodged <= 28)

        ' This path returns the flat no-TFN amount at once. outComponents stays empty, and no
        ' Medicare adjustment, offset, increase or loan is applied.
        If TFNStatus = TFNStatus.Not_Provided OrElse (TFNStatus = TFNStatus.Employee_has_advised_application_or_enquiry_is_lodged AndAlso Not allowTaxReduction) Then
            GetWeeklyWithholdingAmount = CalculateNoTFNTax(TaxTables, ForeignResident, GrossWeeklyEarningsThisPay)
        Else
            ' The Medicare exemption scales replace the normal scale only for a resident who
            ' claims the threshold and is outside the 28-day window. A foreign resident with an
            ' exemption falls through to the general selection.
            If Not ForeignResident AndAlso TaxFreeThresholdClaimed AndAlso Not allowTaxReduction AndAlso (MedicareLevyVariation = MedicareLevyVariation.Half_levy_exemption_claimed OrElse MedicareLevyVariation = MedicareLevyVariation.Full_levy_exemption_claimed) Then
                If MedicareLevyVariation = MedicareLevyVariation.Full_levy_exemption_claimed Then
                    outComponents.ScalesUsed.Add(TaxScaleType.Full_exemption_from_Medicare_levy__NAT_1004)
                    totalWithholdingAmount = CalculateScaleTax(TaxTables, TaxScaleType.Full_exemption_from_Medicare_levy__NAT_1004, GrossWeeklyEarningsThisPay)
                Else
                    outComponents.ScalesUsed.Add(TaxScaleType.Half_exemption_from_Medicare_levy__NAT_1004)
                    totalWithholdingAmount = CalculateScaleTax(TaxTables, TaxScaleType.Half_exemption_from_Medicare_levy__NAT_1004, GrossWeeklyEarningsThisPay)
                End If
            Else
                totalWithholdingAmount = CalculateScaleWithholding(TaxTables, PAYGClassification, PensionerStatus, TaxFreeThresholdClaimed, ForeignResident, HasLoan, EmployerIsRegisteredWithATOToEmployWorkingHolidayMakers, GrossWeeklyEarningsThisPay, GrossEarningsThisFYToDate, outComponents)
            End If

            '3. Medicare worksheet
            If Not ForeignResident AndAlso TaxFreeThresholdClaimed AndAlso Not allowTaxReduction Then
                ' Full exemption and None leave this Nothing, so only Reduction and Half exemption
                ' reach the spouse/family adjustment below.
                medicareScale = Nothing
                If MedicareLevyVariation = MedicareLevyVariation.Reduction Then
                    medicareScale = TaxTables.MedicareScale2__NAT_1004
                ElseIf MedicareLevyVariation = MedicareLevyVariation.Half_levy_exemption_claimed Then
                    medicareScale = TaxTables.MedicareScale6__NAT_1004
                End If

                '3.1 Spouse
                If medicareScale IsNot Nothing AndAlso (HasSpouse OrElse DependentChildCount > 0) Then
                    spouseScale = medicareScale

                    If DependentChildCount = 0 Then
                        ' The yearly family threshold becomes a weekly figure rounded to cents.
                        ' With FamilyThreshold 52000, AdditionalChild 4000 and two children, (8000
                        ' + 52000) / 52 = 1153.846, which gives 1153.85.
                        medicareThreshold = CSng(Math.Round(spouseScale.FamilyThreshold / 52, 2))
                    Else
                        medicareThreshold = CSng(Math.Round((spouseScale.AdditionalChild * DependentChildCount + spouseScale.FamilyThreshold) / 52, 2))
                    End If

                    ' The upper limit of the adjustment band is the threshold times 1.25,
                    ' truncated to whole dollars. For example, 1000.00 gives 1250.
                    medicareSurchargeRelevantMinValue = CInt(Math.Truncate(medicareThreshold * 0.1 / 0.08))
                    ' Earnings are cut to whole dollars and then 0.99 is added, matching the
                    ' coefficient formula. For example, 812.40 becomes 812.99.
                    adjustedWeeklyEarnings = CSng(Math.Truncate(GrossWeeklyEarningsThisPay) + 0.99)

                    ' Outside the band from WeeklyEarningsThreshold up to the surcharge limit,
                    ' MedicareAdjustment keeps its default and the total is unchanged.
                    If adjustedWeeklyEarnings >= spouseScale.WeeklyEarningsThreshold AndAlso adjustedWeeklyEarnings < medicareSurchargeRelevantMinValue Then
                        If adjustedWeeklyEarnings < spouseScale.WeeklyEarningsShadeInThreshold Then
                            ' This is the shade-in band, where earnings minus the adjustment
                            ' factor are multiplied by the SOP multiplier and rounded to a dollar.
                            ' Division binds before subtraction here. With factor 4380000,
                            ' multiplier 1000 and earnings 500.99, (500.99 - 438) * 0.1 = 6.299,
                            ' which gives 6.
                            outComponents.MedicareAdjustment = Math.Round((adjustedWeeklyEarnings - spouseScale.WeeklyAdjustmentFactorTimes10000 / 10000) * spouseScale.SOPMultiplierTimes10000 / 10000, 0)
                            totalWithholdingAmount = CInt(totalWithholdingAmount - outComponents.MedicareAdjustment)
                        ElseIf adjustedWeeklyEarnings < medicareThreshold Then
                            ' Between the shade-in limit and the weekly threshold, the reduction
                            ' is the full levy rate on earnings, truncated. With a levy of 200,
                            ' 900.99 * 0.02 = 18.0198, which gives 18.
                            outComponents.MedicareAdjustment = Math.Truncate(adjustedWeeklyEarnings * spouseScale.LevyTimes10000 / 10000)
                            totalWithholdingAmount = CInt(totalWithholdingAmount - outComponents.MedicareAdjustment)
                        Else
                            ' Above the threshold, the threshold's levy is reduced by the SOP
                            ' divisor rate for each dollar over it. The reduction shrinks toward
                            ' zero as earnings near the surcharge limit.
                            outComponents.MedicareAdjustment = Math.Truncate(medicareThreshold * spouseScale.LevyTimes10000 / 10000 - (adjustedWeeklyEarnings - medicareThreshold) * spouseScale.SOPDivisorTimes10000 / 10000)
                            totalWithholdingAmount = CInt(totalWithholdingAmount - outComponents.MedicareAdjustment)
                        End If
                    End If

                    spouseScale = Nothing
                End If

                ' The offset is applied inside the same resident, threshold-claimed,
                ' outside-window block, so other employees never get it.
                If TaxOffsetClaimed > 0 Then
                    ' The weekly offset is 1.9% of the claimed annual amount, so 500 gives 10.
                    ' Math.Round defaults to round-half-to-even, so an exact .5 goes to the even dollar.
                    outComponents.TaxOffset = Math.Round(TaxOffsetClaimed * 0.019, 0)
                    totalWithholdingAmount = CInt(totalWithholdingAmount - outComponents.TaxOffset)
                End If
            End If

            ' The increase applies on every TFN-provided path, foreign residents included, as a
            ' percentage of gross pay. For example, 1.5 on 1000 gives 15.
            If MedicareIncreasePercentage > 0 Then
                outComponents.MedicareIncrease = Math.Round(MedicareIncreasePercentage / 100 * GrossWeeklyEarningsThisPay, 0)
                totalWithholdingAmount = CInt(totalWithholdingAmount + outComponents.MedicareIncrease)
            End If

            If HasLoan Then
                ' With no Medicare variation, loan repayments are always added. With a variation,
                ' they are added only when income reaches the family threshold worked out below.
                If MedicareLevyVariation = MedicareLevyVariation.None Then
                    outComponents.Loan = CalculateLoanWithholding(TaxTables, TaxFreeThresholdClaimed, GrossWeeklyEarningsThisPay, outComponents)
                    totalWithholdingAmount = totalWithholdingAmount + outComponents.Loan
                Else
                    ' With no spouse and no children, the threshold stays 0, so any non-negative
                    ' income passes the test below.
                    appliesThresholdFamilyDependentChildCorrectedForReportingPeriod = 0

                    If HasSpouse OrElse DependentChildCount > 0 Then
                        ' MedicareDependents is indexed by child count. Beyond its last entry,
                        ' each extra child adds AdditionalChildThreshold. With 4 entries and 5
                        ' children, extraChildCount = 5 - 4 + 1 = 2, giving entry 3 plus two
                        ' additional-child amounts.
                        If DependentChildCount < TaxTables.MedicareDependents.Count Then
                            appliesThresholdFamilyDependentChildCorrectedForReportingPeriod = TaxTables.MedicareDependents(DependentChildCount).Threshold
                        Else
                            extraChildCount = DependentChildCount - TaxTables.MedicareDependents.Count + 1
                            appliesThresholdFamilyDependentChildCorrectedForReportingPeriod = TaxTables.MedicareDependents(TaxTables.MedicareDependents.Count - 1).Threshold + extraChildCount * TaxTables.AdditionalChildThreshold
                        End If
                    End If

                    ' Combined income with the spouse is tested when there is a spouse, and the
                    ' employee's own gross otherwise. The loan amount itself is always taken from
                    ' the employee's own weekly earnings.
                    If If(HasSpouse, CombinedWeeklyIncomeWithSpouse, GrossWeeklyEarningsThisPay) >= appliesThresholdFamilyDependentChildCorrectedForReportingPeriod Then
                        outComponents.Loan = CalculateLoanWithholding(TaxTables, TaxFreeThresholdClaimed, GrossWeeklyEarningsThisPay, outComponents)
                        totalWithholdingAmount = totalWithholdingAmount + outComponents.Loan
                    End If
                End If
            End If

            GetWeeklyWithholdingAmount = totalWithholdingAmount
        End If
    End Function

    ''' <summary>
    ''' Truncates earnings to whole dollars, applies the rate stored times 10000 and truncates
    ''' again, so cents are always dropped rather than rounded. For example, 812.70 at 4700 gives
    ''' 812 * 0.47 = 381.64, which becomes 381.
    ''' </summary>
    Private Function CalculateNoTFNTax(tables As TaxTables, foreignResident As Boolean, weeklyEarnings As Single) As Integer
        Select Case foreignResident
            Case True
                CalculateNoTFNTax = CInt(Math.Truncate(Math.Truncate(CDbl(weeklyEarnings)) * tables.No_TFN__NAT_1004.ForeignResidentTimes10000 / 10000))
            Case Else
                CalculateNoTFNTax = CInt(Math.Truncate(Math.Truncate(CDbl(weeklyEarnings)) * tables.No_TFN__NAT_1004.ResidentTimes10000 / 10000))
        End Select


    End Function



    '4.
    Private Function CalculateScaleWithholding(tables As TaxTables, classification As PAYGClassification, pensioner As PensionerStatus, taxFreeThresholdClaimed As Boolean, foreignResident As Boolean, hasLoan As Boolean, registeredForWorkingHolidayMakers As Boolean, weeklyEarnings As Single, earningsThisFYToDate As Single, ByRef components As TaxComponents) As Integer
        ' Pensioner status takes precedence over classification. Only a non-pensioner is routed by
        ' classification, and any unlisted pensioner status or classification throws. Flat-rate
        ' and bracket results are not added to ScalesUsed.
        Dim withholding As Integer
        Dim rateTimes10000 As Long
        Dim bracketIndex As Integer

        Select Case pensioner
            'pensioner rebates
            Case PensionerStatus.Member_of_an_illness_separated_couple
                components.ScalesUsed.Add(TaxScaleType.Pensioner_illness__NAT_4466)
                withholding = CalculateScaleTax(tables, TaxScaleType.Pensioner_illness__NAT_4466, weeklyEarnings)

            Case PensionerStatus.Member_of_a_couple
                components.ScalesUsed.Add(TaxScaleType.Pensioner_couple__NAT_4466)
                withholding = CalculateScaleTax(tables, TaxScaleType.Pensioner_couple__NAT_4466, weeklyEarnings)

            Case PensionerStatus.Single
                components.ScalesUsed.Add(TaxScaleType.Pensioner_single__NAT_4466)
                withholding = CalculateScaleTax(tables, TaxScaleType.Pensioner_single__NAT_4466, weeklyEarnings)

            Case PensionerStatus.Not_a_pensioner
                Select Case classification
                    Case PAYGClassification.Regular

                        If foreignResident = True Then
                            ' A foreign resident on the Regular classification gets the flat
                            ' foreign rate with 0.99 cents added before rounding.
                            withholding = CalculateFlatRateWithholding(tables.TFN_Provided.ForeignResidentTimes10000, weeklyEarnings, True)
                        Else
                            If taxFreeThresholdClaimed = True Then
                                components.ScalesUsed.Add(TaxScaleType.Tax_free_threshold_claimed__NAT_1004)
                                withholding = CalculateScaleTax(tables, TaxScaleType.Tax_free_threshold_claimed__NAT_1004, weeklyEarnings)
                            Else
                                components.ScalesUsed.Add(TaxScaleType.Tax_free_threshold_not_claimed__NAT_1004)
                                withholding = CalculateScaleTax(tables, TaxScaleType.Tax_free_threshold_not_claimed__NAT_1004, weeklyEarnings)
                            End If
                        End If


                    Case PAYGClassification.Working_holiday_maker

                        If registeredForWorkingHolidayMakers = True Then
                            ' The rate defaults to the first bracket. The scan runs from the top
                            ' bracket down and takes the first bracket whose lower neighbour's
                            ' limit is exceeded by earnings so far this year, not this pay. With
                            ' limits 45000 and 120000, year-to-date earnings of 50000 select
                            ' bracket 1.
                            rateTimes10000 = tables.WorkingHolidayMakers__NAT_75331(0).TaxRateTimes10000

                            For bracketIndex = tables.WorkingHolidayMakers__NAT_75331.Count - 1 To 1 Step -1
                                If earningsThisFYToDate > tables.WorkingHolidayMakers__NAT_75331(bracketIndex - 1).IncomeLessThanOrEqualTo Then
                                    rateTimes10000 = tables.WorkingHolidayMakers__NAT_75331(bracketIndex).TaxRateTimes10000
                                    Exit For
                                End If
                            Next

                            withholding = CalculateFlatRateWithholding(rateTimes10000, weeklyEarnings)
                        Else
                            ' An employer not registered for working holiday makers withholds at
                            ' the foreign resident rate, without added cents.
                            withholding = CalculateFlatRateWithholding(tables.TFN_Provided.ForeignResidentTimes10000, weeklyEarnings)
                        End If

                    Case PAYGClassification.Actor_variety_artist_or_other_entertainer

                        If foreignResident = True Then
                            withholding = CalculateActorsForeignTax(tables, weeklyEarnings)
                        Else
                            If taxFreeThresholdClaimed = True Then
                                components.ScalesUsed.Add(TaxScaleType.Actors_tax_free_threshold_claimed__NAT_1023)
                                withholding = CalculateScaleTax(tables, TaxScaleType.Actors_tax_free_threshold_claimed__NAT_1023, weeklyEarnings)
                            Else
                                components.ScalesUsed.Add(TaxScaleType.Actors_tax_free_threshold_not_claimed__NAT_1023)
                                withholding = CalculateScaleTax(tables, TaxScaleType.Actors_tax_free_threshold_not_claimed__NAT_1023, weeklyEarnings)
                            End If
                        End If


                    Case PAYGClassification.Seasonal_worker_programme
                        ' The seasonal worker rate applies regardless of residency or threshold
                        ' claim, with 0.99 cents added.
                        withholding = CalculateFlatRateWithholding(tables.SeasonalWorkerProgramRateTimes10000, weeklyEarnings, True)

                    Case PAYGClassification.Horticultural_or_shearing_industry
                        If foreignResident = True Then
                            withholding = CalculateFlatRateWithholding(tables.TFN_Provided.ForeignResidentTimes10000, weeklyEarnings)
                        Else
                            withholding = CalculateFlatRateWithholding(tables.TFN_Provided.ResidentTimes10000, weeklyEarnings)
                        End If

                    Case Else
                        ' The message text is looked up by number, and the unhandled enum value is
                        ' appended as an integer.
                        Throw New Exception(StringTable.StringTable.GetMessageText(643728) & CStr(CInt(classification)))
                End Select

            Case Else
                Throw New Exception(StringTable.StringTable.GetMessageText(643800) & CInt(pensioner))
        End Select

        CalculateScaleWithholding = withholding
    End Function

    '5.

    Private Function CalculateLoanWithholding(tables As TaxTables, taxFreeThresholdClaimed As Boolean, weeklyEarnings As Single, ByRef components As TaxComponents) As Integer
        ' The chosen HELP scale is recorded in the shared components record, and the scale formula
        ' gives the dollar amount for the loan.
        Dim loanAmount As Integer

        Select Case taxFreeThresholdClaimed
            Case True
                components.ScalesUsed.Add(TaxScaleType.HELP_tax_free_threshold_claimed__NAT_3539)
                loanAmount = CalculateScaleTax(tables, TaxScaleType.HELP_tax_free_threshold_claimed__NAT_3539, weeklyEarnings)
            Case False
                components.ScalesUsed.Add(TaxScaleType.HELP_tax_free_threshold_not_claimed__NAT_3539)
                loanAmount = CalculateScaleTax(tables, TaxScaleType.HELP_tax_free_threshold_not_claimed__NAT_3539, weeklyEarnings)
        End Select

        CalculateLoanWithholding = loanAmount
    End Function

    ''' <summary>
    ''' Multiplies whole-dollar earnings, plus 0.99 when addCents is set, by the rate stored times
    ''' 10000, then rounds half up to a dollar. For example, rate 1500 with 812.40 and cents gives
    ''' 1219485; its remainder 9485 is at least 5000, so the result is 122.
    ''' </summary>
    Private Function CalculateFlatRateWithholding(rateTimes10000 As Long, weeklyEarnings As Single, Optional addCents As Boolean = False) As Integer

        Dim amountTimes10000 As Single
        Dim result As Integer

        amountTimes10000 = CSng((rateTimes10000 * (Math.Truncate(CDbl(weeklyEarnings)) + CDbl(If(addCents = True, 0.99, 0)))))

        ' Rounding is done on the remainder of the value times 10000, so a fraction of .5000 or
        ' more rounds up and anything less is cut off.
        If (amountTimes10000 Mod 10000 >= 5000) Then
            result = CInt(Math.Truncate(amountTimes10000 / 10000) + 1)
        Else
            result = CInt(Math.Truncate(amountTimes10000 / 10000))
        End If

        CalculateFlatRateWithholding = result
    End Function

    '6 tax amount formula
    Private Function CalculateScaleTax(tables As TaxTables, scale As TaxScaleType, weeklyEarnings As Single) As Integer
        Dim row As Coefficient
        Dim scaledAmount As Single
        Dim result As Integer

        row = FindCoefficient(tables, scale, weeklyEarnings)
        ' The value is a*(whole dollars + 0.99) - b, with both coefficients stored times 10000.
        ' For example, a=1900, b=684000 and 500.40 give 951881 - 684000 = 267881, which rounds to
        ' 27. A negative value has a negative remainder and is truncated toward zero.
        scaledAmount = CSng(row.aTimes10000 * (Math.Truncate(CDbl(weeklyEarnings)) + 0.99) - row.bTimes10000)

        If scaledAmount Mod 10000 >= 5000 Then
            result = CInt(Math.Truncate(scaledAmount / 10000) + 1)
        Else
            result = CInt(Math.Truncate(scaledAmount / 10000))
        End If

        CalculateScaleTax = result
    End Function
    '6.1

    Private Function FindCoefficient(tables As TaxTables, scale As TaxScaleType, weeklyEarnings As Single) As Coefficient
        ' Stays Nothing when earnings are below every row's lower bound.
        Dim match As Coefficient = Nothing
        Dim last As Integer = tables(scale).Count - 1

        ' Rows must be in ascending order of lower bound. Scanning from the last row down returns
        ' the highest row whose lower bound is not above the raw earnings.
        For i = last To _
        0 Step -1
            If weeklyEarnings >= tables(scale)(i).WeeklyEarningsGreaterThanOrEqualTo Then
                match = tables(scale)(i)
                Exit For
            End If
        Next

        FindCoefficient = match
    End Function

    '7.
    Private Function CalculateActorsForeignTax(tables As TaxTables, weeklyEarnings As Single) As Integer
        Dim result, itemIndex, lastIndex, amountOver, k As Integer

        Dim bracket As IncomeRangeWithBase
        Dim amountTimes10000 As Single

        ' The last bracket is the default for earnings above every listed limit, so the scan
        ' checks only the brackets before it.
        itemIndex = tables.ActorsForeignResident__NAT_1023.Count - 1
        lastIndex = tables.ActorsForeignResident__NAT_1023.Count - 2

        For k = 0 To lastIndex
            If weeklyEarnings <= tables.ActorsForeignResident__NAT_1023(k).IncomeLessThanOrEqualTo Then
                itemIndex = k
                Exit For
            End If
        Next

        ' Only whole dollars above the previous bracket's upper limit are taxed at the bracket
        ' rate. The first bracket has no previous limit, so its amount over is 0.
        amountOver = 0
        If itemIndex > 0 Then
            amountOver = CInt(Math.Truncate(weeklyEarnings - tables.ActorsForeignResident__NAT_1023(itemIndex - 1).IncomeLessThanOrEqualTo))
        End If
        bracket = tables.ActorsForeignResident__NAT_1023(itemIndex)
        ' The base tax is scaled by 10000 to match the rate, then rounded half up. For example,
        ' base 325, rate 4500 and 250 over give 4375000, which rounds to 438.
        amountTimes10000 = bracket.BaseTax * 10000 + amountOver * bracket.TaxRateTimes10000

        If amountTimes10000 Mod 10000 >= 5000 Then
            result = CInt(Math.Truncate(amountTimes10000 / 10000) + 1)
        Else
            result = CInt(Math.Truncate(amountTimes10000 / 10000))
        End If
        CalculateActorsForeignTax = result
    End Function


End Module
End Namespace
