' Builds and adjusts the pay rows of a submitted timesheet against a pay group. InitialiseColumns
' rebuilds the column set from the pay group. The fill routines then walk every row, or one chosen
' row, and resolve the row's staff member and pay group. They pass each paid split of 14 days to
' ProcessSplit, then price the row's adjustments and raise progress. Adjustments are read by the
' same index as Columns, so the column set must be built first.
' MeldAdjacentSplitsAndClearPHAndOTFlags separately collapses touching paid splits with matching
' department, role type and allowance name, and clears their PH and OT flags.
Imports ObsaTo
Imports ObsaTo.Core
Imports WelroDex.AwardUtilsv2_0
Imports WelroDex.Cloud.Session
Imports RosterRules2
Imports AllowanceHelpers

Namespace WelroDex
Partial Public Class clSubmitted

#Region "Variables"
#End Region

    ''' <summary>
    ''' Discards any existing column set and adds one column per pay group column, in the pay
    ''' group's order, so later column indexes (adjustments, split column minutes, manual columns)
    ''' line up with the pay group's columns; several of the flags passed are fixed literals rather
    ''' than copied from the pay group column.
    ''' </summary>
    Public Sub InitialiseColumns(payUse As clGroups.clPayGroup)
        'sets up the columns from the columns of the pay group
        Columns = New clColumns
        For X As Integer = 0 To payUse.Columns.Count - 1
            Dim useCol As clGroups.clColumn = payUse.Columns.Item(X)
            Columns.Add(useCol.Name, useCol.Alias, useCol.IsManual, True, useCol.InBudget, False, False, useCol.NotToPayroll, False, useCol.NegForPayroll, useCol.Mult, useCol.LMFixRate, useCol.IsOpt, False, useCol.NoCasLoad, useCol.MinHrs, useCol.MinIsPerPay, useCol.MinIsPerWeek, useCol.MaxHrs, useCol.MaxIsPerPay, useCol.MaxIsPerWeek, useCol.RoundUp, useCol.UseAltRate, useCol.PayrollCode, useCol.AddPCToCol, useCol.PCToAdd, useCol.IsLeave, useCol.InclInHrsTot, useCol.ExclFromHrsPaid, useCol.AltBaseRate, useCol.WLPayrollOnly)
        Next 'X
    End Sub

    ''' <summary>
    ''' A RowIndex of -1 processes every row; any other index processes just that row, and an index
    ''' past the last row returns without processing or raising progress.
    ''' </summary>
    Private Sub Fill_PayGroups_HourlyRates_Multipliers_Allowances(stfUse As clStaff, payUse As clGroups.clPayGroup, StartDate As Date, siteCustomisedAward As CustomisedAward, Optional RowIndex As Integer = -1)
        'alt base rate system
        'for each row
        'find the appropriate pay group to use
        ' 1. Can look up in pay group dic using either the row's staff code (paygroup dic indexed by staff code)
        '    or using the staff index of the row's staff code.
        ' 2. The "wage" (payGroup) index of the staff should be found using the staff index.
        If RowIndex <> -1 Then
            If RowIndex >= Me.Rows.Count Then Exit Sub
            Fill_PayGroups_HourlyRates_Multipliers_Allowances_Process(stfUse, payUse, StartDate, RowIndex, siteCustomisedAward)
            Exit Sub
        End If
        For Y As Integer = 0 To Me.Rows.Count - 1
            Fill_PayGroups_HourlyRates_Multipliers_Allowances_Process(stfUse, payUse, StartDate, Y, siteCustomisedAward)
        Next 'Row
    End Sub

    ''' <summary>
    ''' Rows whose staff code is not found in stfUse get no split processing and no adjustments, but
    ''' still count towards progress.
    ''' </summary>
    Private Sub Fill_PayGroups_HourlyRates_Multipliers_Allowances_Process(stfUse As clStaff, payUse As clGroups.clPayGroup, StartDate As Date, RowIndex As Integer, siteCustomisedAward As CustomisedAward)
        'RowIndex must be within range of available rows

        Dim StaffIndex As Integer = stfUse.IndexOf(Me.Rows(RowIndex).StaffCode, True)
        Dim useGroup As clGroups.clGroup
        Dim IsPH As Boolean

        If StaffIndex = -1 Then
            useGroup = Nothing
        Else
            useGroup = GetPayGroup(stfUse, stfUse(StaffIndex).Code, payUse)
        End If

        'process each paid split of each day in the row
        For D As Integer = 0 To 13
            ' All 14 days are walked whatever the fortnightly setting; the IsPH flag passed to
            ' ProcessSplit is True only for the first paid split of each day and False for every
            ' later split.
            If Me.Rows(RowIndex).Days(D).PaidSplits.Count > 0 AndAlso StaffIndex <> -1 Then
                IsPH = True
                For S As Integer = 0 To Me.Rows(RowIndex).Days(D).PaidSplits.Count - 1
                    ProcessSplit(StartDate, stfUse, payUse, useGroup, Me.Rows(RowIndex).Days(D).PaidSplits(S), StaffIndex, StartDate.AddDays(D), IsPH, siteCustomisedAward)
                    IsPH = False
                Next S
            End If
        Next D

        If StaffIndex <> -1 Then
            'apply the row's adjustments if there is a staff index
            ProcessAdjustments(stfUse, RowIndex, StartDate, payUse, useGroup, Me.Rows(RowIndex).rawAdjustments, StaffIndex, siteCustomisedAward)
        End If

        Dim Progress As Integer
        miRowsProcessed += 1
        ' miRowsProcessed and miTotalRowCount must be set up before the run; the division gives a
        ' Double that is rounded into the Integer, e.g. 2 of 3 rows gives 66.67 and reports 67,
        ' and the clamp stops extra rows from reporting above 100.
        Progress = miRowsProcessed / miTotalRowCount * 100
        If Progress > 100 Then Progress = 100
        RaiseEvent ProgressChanged(Progress)
    End Sub

    ''' <summary>
    ''' Prices each non-zero column adjustment of the row and adds the amount to the first day's
    ''' first paid split, after the day splits have already been processed.
    ''' </summary>
    Private Sub ProcessAdjustments(stfUse As clStaff, RowIndex As Integer, StartDate As Date, payUse As clGroups.clPayGroup, useGroup As clGroups.clGroup, Adjust As List(Of Single), StaffIndex As Integer, siteCustomisedAward As CustomisedAward)
        If StaffIndex = -1 OrElse useGroup Is Nothing Then
            Exit Sub
        End If
        Dim UseArea As String = StaffRosterHelpers.GetFirstDepartmentName(Username, stfUse(StaffIndex).Code)
        If Rows(RowIndex).HasAdjustments = True Then
            For X As Integer = 0 To Columns.Count - 1
                Dim baseRate As Single = 0
                Dim mult As Single = 0
                Dim NoCasLoad As Boolean = False
                ' Columns are matched to the pay group by name; when no match is found baseRate
                ' and mult stay 0 and NoCasLoad stays False for the rate calculation.
                Dim rateCode As Integer = payUse.IndexOfColumn(Columns.Item(X).Name)
                If rateCode <> -1 Then
                    Dim currentCol As clGroups.clColumn = payUse.Columns.Item(rateCode)
                    NoCasLoad = currentCol.NoCasLoad
                    mult = modAPIAwardv2_0.GetMultiplier(currentCol, siteCustomisedAward)
                    baseRate = modAPIAwardv2_0.GetBaseRate(currentCol, siteCustomisedAward, stfUse.Item(StaffIndex), StartDate, True)
                End If
                Dim colValue As Single = Rows(RowIndex).Adjustments(X)
                If colValue <> 0 Then
                    ' Example: an adjustment of 2 on a column whose loaded, multiplied hourly rate
                    ' comes out as 30 adds 60 to that column's rawBeforeBonus.
                    Dim colTotal As Single = (GetHourlyRateLoadedAndMultiplied(baseRate, mult, useGroup.CasLoad, NoCasLoad) * colValue)
                    ' When day 0 has no paid splits, a zero-length split in the staff member's
                    ' first department is created to carry the amounts, so adjustments land on day
                    ' 0, split 0.
                    If Rows(RowIndex).Days(0).PaidSplits.Count = 0 Then
                        Rows(RowIndex).Days(0).PaidSplits.Add(New clPaidSplit(New clPeriod(0, 0, 0, 0), "", UseArea, "", False, False, Nothing))
                    End If
                    Rows(RowIndex).Days(0).PaidSplits(0).SplitColumnMinutes(X).rawBeforeBonus += colTotal
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' With RowIndex -1 every row is processed; otherwise the outer loop jumps to that row and
    ''' leaves after it, and an out-of-range index does nothing. Only the first 7 days are visited
    ''' unless the fortnightly timesheet setting is on.
    ''' </summary>
    Private Sub MeldAdjacentSplitsAndClearPHAndOTFlags(DoNotMeldReallocatedSplits As Boolean, Optional RowIndex As Integer = -1)
        'meld successive identical paid splits (ie where user has pressed split button on the same rate)
        'and clear PH and OT flags from all paid splits
        For X As Integer = 0 To Rows.Count - 1
            If RowIndex <> -1 Then
                If RowIndex >= Rows.Count Then Exit Sub
                X = RowIndex
            End If
            For Y As Integer = 0 To CInt(IIf(GarviDex.FortnightlyTimesheet, 13, 6))
                With Me.Rows(X).Days(Y)
                    ' Walking backwards keeps RemoveAt from shifting splits not yet visited and
                    ' lets a merged split be compared again with its predecessor, so spans 8-10,
                    ' 10-12 and 12-14 collapse into one span 8-14; at S=1 split 0 can absorb split
                    ' 1.
                    For S As Integer = .PaidSplits.Count - 1 To 1 Step -1 'not interested in the bonus split
                        .PaidSplits(S).IsOT = False
                        .PaidSplits(S).IsPH = False
                        ' Splits merge only when the earlier one ends exactly where the later
                        ' starts and department, role type and allowance name all match; when
                        ' DoNotMeldReallocatedSplits is True the ReallocatedFrom values must match
                        ' too.
                        If (DoNotMeldReallocatedSplits = False OrElse .PaidSplits(S - 1).ReallocatedFrom = .PaidSplits(S).ReallocatedFrom) AndAlso
                            .PaidSplits(S - 1).Span.EndTime = .PaidSplits(S).Span.StartTime AndAlso
                            .PaidSplits(S - 1).Department = .PaidSplits(S).Department AndAlso
                            .PaidSplits(S - 1).RoleType = .PaidSplits(S).RoleType AndAlso
                            .PaidSplits(S - 1).AllowanceName = .PaidSplits(S).AllowanceName Then

                            'remove & merge
                            Dim optAllowUse1 As List(Of ObsaTo.Core.OptAllowance.Input) = .PaidSplits(S - 1).optAllow
                            If optAllowUse1 IsNot Nothing Then
                                For TS As Integer = 0 To optAllowUse1.Count - 1
                                    Dim optIndex As Integer = AllowanceUtils.IndexOfApiId(OptAllow, optAllowUse1(TS).OptId)
                                    ' An optional allowance whose definition has Ptype 0 and whose
                                    ' value reads as zero is given its own split's span length,
                                    ' e.g. a span from 540 to 600 gets "60", so each side carries
                                    ' its own duration into MergeInputs; inputs whose OptId is not
                                    ' in OptAllow are left unchanged.
                                    If optIndex <> -1 AndAlso OptAllow(optIndex).Ptype = 0 AndAlso Val(optAllowUse1(TS).Val) = 0 Then
                                        optAllowUse1(TS).Val = CStr(.PaidSplits(S - 1).Span.EndTime - .PaidSplits(S - 1).Span.StartTime)
                                    End If
                                Next
                            End If
                            Dim optAllowUse2 As List(Of ObsaTo.Core.OptAllowance.Input) = .PaidSplits(S).optAllow
                            If optAllowUse2 IsNot Nothing Then
                                For TS As Integer = 0 To optAllowUse2.Count - 1
                                    Dim optIndex As Integer = AllowanceUtils.IndexOfApiId(OptAllow, optAllowUse2(TS).OptId)
                                    If optIndex <> -1 AndAlso OptAllow(optIndex).Ptype = 0 AndAlso Val(optAllowUse2(TS).Val) = 0 Then
                                        optAllowUse2(TS).Val = CStr(.PaidSplits(S).Span.EndTime - .PaidSplits(S).Span.StartTime)
                                    End If
                                Next
                            End If
                            AllowanceUtils.MergeInputs(optAllowUse1, optAllowUse2)
                            .PaidSplits(S - 1).optAllow = optAllowUse1
                            ' An empty merged list is stored as Nothing rather than as an empty
                            ' list.
                            If .PaidSplits(S - 1).optAllow IsNot Nothing AndAlso .PaidSplits(S - 1).optAllow.Count = 0 Then
                                .PaidSplits(S - 1).optAllow = Nothing
                            End If
                            ' The span is extended only after the allowance values are set, since
                            ' those use the earlier split's original length.
                            .PaidSplits(S - 1).Span.EndTime = .PaidSplits(S).Span.EndTime

                            For XX As Integer = 0 To Columns.Count - 1
                                If Columns.Item(XX).IsManual Then
                                    ' Manual minutes are only carried when either split
                                    ' already has columns. Both lists are padded so index XX
                                    ' exists before adding.
                                    If .PaidSplits(S - 1).rawTSColumns.Count > 0 OrElse .PaidSplits(S).rawTSColumns.Count > 0 Then
                                        Do While XX >= .PaidSplits(S - 1).rawTSColumns.Count
                                            .PaidSplits(S - 1).rawTSColumns.Add(New clTSCol)
                                        Loop
                                        Do While XX >= .PaidSplits(S).rawTSColumns.Count
                                            .PaidSplits(S).rawTSColumns.Add(New clTSCol)
                                        Loop
                                        .PaidSplits(S - 1).rawTSColumns(XX).rawMinsNoSpan += .PaidSplits(S).rawTSColumns(XX).rawMinsNoSpan
                                    End If
                                End If
                            Next

                            ' The earlier split now covers both spans; only manual columns'
                            ' rawMinsNoSpan are carried over from the removed split.
                            .PaidSplits.RemoveAt(S)

                        End If
                    Next S
                    ' Split 0 is never the S of the loop, so its flags are cleared here, guarded
                    ' for days with no splits.
                    If .PaidSplits.Count > 0 Then
                        .PaidSplits(0).IsOT = False
                        .PaidSplits(0).IsPH = False
                    End If
                End With
            Next Y
            If RowIndex <> -1 Then Exit Sub
        Next 'X
    End Sub

End Class
End Namespace
