' Builds an ObsaTo.Core.PayGroup from an older clGroups.clPayGroup by creating new objects and
' copying each setting across. Columns are converted first, then roles, then groups, then the
' pay-group-wide options and flags. Roles pass their four rule lists through ConvertFromOldRule,
' and groups go through ConvertFromOldGroupFormat. Every list is walked from index 0 upward and
' appended, so the result keeps the source order.
Imports System.Xml.Serialization
Imports System.ServiceModel
Namespace WelroDex.PayGroupUtilsv2_0
Partial Public Module modAPIPayGroupv2_0

    ''' <summary>
    ''' Passing Nothing throws a NullReferenceException at the first member access inside the With
    ''' block, before any result is built.
    ''' </summary>
    Public Function ConvertFromOldPayGroupFormat(ByVal OldPayGroup As clGroups.clPayGroup) As ObsaTo.Core.PayGroup
        Dim ret As New ObsaTo.Core.PayGroup
        With OldPayGroup
            For i As Integer = 0 To .Columns.Count - 1
                Dim ocol = .Columns(i)
                Dim ncol As New ObsaTo.Core.PayGroup.Column

                ' Column flags are appended one at a time into the new column's own Flags list
                ' rather than assigned as a list, and they keep their original order.
                For j As Integer = 0 To ocol.rawFlags.Count - 1
                    ncol.Flags.Add(ocol.rawFlags(j))
                Next

                ncol.Name = ocol.Name
                ncol.Mult = ocol.Mult
                ncol.MinIsPerPay = ocol.MinIsPerPay
                ncol.MinIsPerWeek = ocol.MinIsPerWeek
                ncol.MinHrs = ocol.MinHrs
                ncol.FixRate = ocol.FixRate
                ncol.AltBaseRate = ocol.AltBaseRate
                ncol.UseAltRate = ocol.UseAltRate
                ncol.NegForPayroll = ocol.NegForPayroll
                ncol.NoCasLoad = ocol.NoCasLoad
                ncol.RoundUp = ocol.RoundUp
                ncol.MapToMYOB = ocol.MapToMYOB
                ncol.WLPayrollOnly = ocol.WLPayrollOnly
                ncol.IsManual = ocol.IsManual
                ncol.IsLeave = ocol.IsLeave
                ncol.IsDollars = ocol.IsDollars
                ncol.InclInHrsTot = ocol.InclInHrsTot
                ncol.ExclFromHrsPaid = ocol.ExclFromHrsPaid
                ncol.PayrollCode = ocol.PayrollCode
                ncol.MaxHrs = ocol.MaxHrs
                ncol.MaxIsPerWeek = ocol.MaxIsPerWeek
                ncol.MaxIsPerPay = ocol.MaxIsPerPay
                ncol.IsOpt = ocol.IsOpt
                ncol.DefChecked = ocol.DefChecked
                ncol.AddPCToCol = ocol.AddPCToCol
                ncol.Alias = ocol.Alias
                ncol.PCToAdd = ocol.PCToAdd
                ncol.HideCentral = ocol.HideCentral
                ncol.InBudget = ocol.InBudget
                ncol.LMFixRate = ocol.LMFixRate
                ncol.NotToPayroll = ocol.NotToPayroll

                ret.Columns.Add(ncol)
            Next

            For i As Integer = 0 To .Roles.Count - 1
                Dim orle = .Roles(i)
                Dim nrle As New ObsaTo.Core.Role
                For j As Integer = 0 To orle.ApplicGroups.Count - 1
                    nrle.ApplicGroups.Add(orle.ApplicGroups(j))
                Next
                nrle.ApplicPHOnly = orle.ApplicPHOnly
                nrle.Name = orle.Name
                nrle.Accrue = orle.Accrue
                nrle.AccrueAdd = orle.AccrueAdd
                nrle.AccrueMult = orle.AccrueMult
                nrle.LoadPC = orle.LoadPC
                nrle.ExcludeFromTimesheets = orle.ExcludeFromTimesheets
                ' CType between two enums converts by underlying numeric value, so both enums must
                ' use matching numbers. A value with no member in RoleOTOption passes through as
                ' an undefined number and raises no error.
                nrle.InOT = CType(orle.InOT, ObsaTo.Core.RoleOTOption)
                nrle.SendOnSMS = orle.SendOnSMS
                nrle.WageEasyPayRateCode = orle.WageEasyPayRateCode
                nrle.UsePHRules = orle.UsePHRules
                nrle.AllowBook = orle.AllowBook
                nrle.ApplicNotPH = orle.ApplicNotPH
                nrle.NoRosterPrint = orle.NoRosterPrint
                nrle.NoHourlyAccrual = orle.NoHourlyAccrual
                nrle.CountsToOT2Wkly = orle.CountsToOT2Wkly
                nrle.CountsToOT4Wkly = orle.CountsToOT4Wkly
                nrle.CountsToOT8Wkly = orle.CountsToOT8Wkly
                nrle.CountsToOTDaily = orle.CountsToOTDaily
                nrle.CountsToOTFN = orle.CountsToOTFN
                nrle.CountsToOTWeekly = orle.CountsToOTWeekly
                nrle.IsWorked = orle.IsWorked
                nrle.IsLeave = orle.IsLeave
                nrle.OnTopOfSalary = orle.OnTopOfSalary
                nrle.StretchWholeDay = orle.StretchWholeDay
                ' The array is sized to the source count. Seven entries give bounds 0 to 6, and
                ' zero entries give an empty array with upper bound -1, so the following loop does
                ' not run.
                nrle.NADays = New Boolean(orle.NADays.Count - 1) {}
                For j As Integer = 0 To orle.NADays.Count - 1
                    nrle.NADays(j) = orle.NADays(j)
                Next
                nrle.NAExceptions = orle.NAExceptions

                ' Each alternate mapping becomes a new AltRoleMap carrying only OrigCol and
                ' NewCol, appended in source order.
                For j As Integer = 0 To orle.AltMappings.Count - 1
                    Dim oran = orle.AltMappings(j)
                    Dim nran As New ObsaTo.Core.AltRoleMap
                    nran.OrigCol = oran.OrigCol
                    nran.NewCol = oran.NewCol
                    nrle.AltMappings.Add(nran)
                Next

                nrle.UseOTPHRules = orle.UseOTPHRules

                ' The OT public-holiday, OT, public-holiday and general rule lists each convert
                ' one rule at a time through ConvertFromOldRule.
                For j As Integer = 0 To orle.OTPHRules.Count - 1
                    nrle.OTPHRules.Add(ConvertFromOldRule(orle.OTPHRules(j)))
                Next

                For j As Integer = 0 To orle.OTRules.Count - 1
                    nrle.OTRules.Add(ConvertFromOldRule(orle.OTRules(j)))
                Next

                For j As Integer = 0 To orle.PHRules.Count - 1
                    nrle.PHRules.Add(ConvertFromOldRule(orle.PHRules(j)))
                Next

                ' RoleOpt is cast by numeric value in the same way as InOT, so the two RoleOption
                ' enums must stay aligned.
                nrle.RoleOpt = CType(orle.RoleOpt, ObsaTo.Core.RoleOption)

                For j As Integer = 0 To orle.Rules.Count - 1
                    nrle.Rules.Add(ConvertFromOldRule(orle.Rules(j)))
                Next

                ' Two separate old fields are folded into OptAllow's Set and Value pair. Set
                ' records whether the role is an optional allowance, and Value records whether
                ' that allowance is entered as input.
                nrle.OptAllow.Set = orle.IsOptAllowance
                nrle.OptAllow.Value = orle.OptAllowanceIsInput

                nrle.LoadAddToBase = orle.LoadAddToBase
                nrle.LoadAddToTot = orle.LoadAddToTot

                ret.Roles.Add(nrle)
            Next

            For i As Integer = 0 To .Groups.Count - 1
                ' Each group is handed to ConvertFromOldGroupFormat, and its result is appended in
                ' source order.
                ret.Groups.Add(ConvertFromOldGroupFormat(.Groups(i)))
            Next

            ' The travel-log switch and its timesheet column are combined into LogBookCol in the
            ' same Set and Value form as OptAllow.
            ret.LogBookCol.Set = .UsesTravelLog
            ret.LogBookCol.Value = .LogBookTSCol

            ' The sense of this flag is inverted. If the old group has UseNewPHRules = True, the
            ' result gets UseLegacyPHRules = False, and the reverse also holds.
            ret.UseLegacyPHRules = Not .UseNewPHRules

            ret.UseFourWkOT = .UseFourWkOT
            ret.UseTwoWkOT = .UseTwoWkOT
            ret.UseEightWkOT = .UseEightWkOT
            ret.Shifts24Hr = .Shifts24Hr

            ret.KeepWrappedPenaltiesOnSameDay = .KeepWrappedPenaltiesOnSameDay
            ret.KeepWrapOnPubHols = .KeepWrapOnPubHols
            ret.KeepWrapOnDayIndex = .KeepWrapOnDayIndex

            ' The daylight-saving option is cast by numeric value into DaylightSavingRule, with
            ' the same alignment requirement as the role enums.
            ret.DSTOpt = CType(.DSTOpt, ObsaTo.Core.DaylightSavingRule)

            ' Pay-group flags are appended item by item, the same way as the column flags.
            For i As Integer = 0 To .Flags.Count - 1
                ret.Flags.Add(.Flags(i))
            Next

            ret.UseMajorityDayForPenalties = .UseMajorityDayForPenalties
            ret.MajorityNextDayOnDayIndex = .MajorityNextDayOnDayIndex
            ret.WhenThereIsNoMajorityUseNextDay = .WhenThereIsNoMajorityUseNextDay
            ret.RoundAccrualsToDP = .RoundAccrualsToDP
            ret.FourWkOTStart = .FourWkOTStart
            ret.TwoWkOTStart = .TwoWkOTStart
            ret.EightWkOTStart = .EightWkOTStart
            ret.ApplyWrapRulesToOT = .ApplyWrapRulesToOT
        End With
        ' The returned PayGroup is a newly created object built entirely from the copied values.
        Return ret
    End Function

End Module
End Namespace
