' Converts a PayGroup from the ObsaTo.Core model into a new clGroups.clPayGroup by copying it
' field by field. Columns, flags, nested groups and roles are each walked by index and rebuilt as
' clGroups objects. Nested groups are handed to ConvertToOldGroupFormat, and each role rule list
' is handed to ConvertToOldRule. Some values are reshaped rather than copied: enums are cast
' across types, the legacy public-holiday flag is inverted, and Set/Value pairs are split into two
' separate fields. The input is only read, and the result is built up by Add calls on retVal's
' collections.
Option Strict On
Imports ObsaTo.Core
Imports ObsaTo.Shared
Namespace WelroDex.PayGroupUtilsv2_0
    Partial Public Module modAPIPayGroupv2_0


        ''' <summary>
        ''' A Nothing argument fails at the first member access in the column loop, before anything
        ''' is returned.
        ''' </summary>
        Function ConvertToOldPayGroupFormat(PayGroup As PayGroup) As clGroups.clPayGroup
            Dim retVal As New clGroups.clPayGroup
            Dim newVal = PayGroup
            With retVal
                ' Index loops run from 0 to Count - 1, so an empty collection gives 0 To -1 and
                ' the body never runs.
                For intCount = 0 To newVal.Columns.Count - 1
                    Dim Col As New clGroups.clColumn
                    ' This inner With changes what a leading dot means: it now reads from the
                    ' source column, so every destination field must be written through Col
                    ' explicitly.
                    With newVal.Columns(intCount)

                        Col.AddPCToCol = .AddPCToCol
                        Col.Alias = .Alias
                        Col.DefChecked = .DefChecked
                        Col.ExclFromHrsPaid = .ExclFromHrsPaid
                        Col.FixRate = .FixRate

                        ' Source flags are appended one by one into rawFlags, keeping their order.
                        For intCount1 = 0 To .Flags.Count - 1
                            Col.rawFlags.Add(.Flags(intCount1))
                        Next

                        Col.HideCentral = .HideCentral
                        Col.InBudget = .InBudget
                        Col.InclInHrsTot = .InclInHrsTot
                        Col.IsDollars = .IsDollars
                        Col.IsLeave = .IsLeave
                        Col.IsManual = .IsManual
                        Col.IsOpt = .IsOpt
                        Col.LMFixRate = .LMFixRate
                        Col.MapToMYOB = .MapToMYOB
                        Col.MaxHrs = .MaxHrs
                        Col.MaxIsPerPay = .MaxIsPerPay
                        Col.MaxIsPerWeek = .MaxIsPerWeek
                        Col.MinHrs = .MinHrs
                        Col.MinIsPerPay = .MinIsPerPay
                        Col.MinIsPerWeek = .MinIsPerWeek
                        Col.Mult = .Mult
                        Col.Name = .Name
                        Col.NegForPayroll = .NegForPayroll
                        Col.NoCasLoad = .NoCasLoad
                        Col.NotToPayroll = .NotToPayroll
                        Col.PayrollCode = .PayrollCode
                        Col.PCToAdd = .PCToAdd
                        Col.RoundUp = .RoundUp
                        Col.UseAltRate = .UseAltRate
                        Col.AltBaseRate = .AltBaseRate
                        Col.WLPayrollOnly = .WLPayrollOnly

                    End With
                    ' Now that the inner With has ended, the leading dot refers to retVal again,
                    ' so the built column joins the result's Columns.
                    .Columns.Add(Col)
                Next

                ' CType between two enum types converts by the underlying numeric value, not by
                ' member name, so both enums must number their members alike.
                .DSTOpt = CType(newVal.DSTOpt, modEnums.enmDaylightSaving)

                For intCount = 0 To newVal.Flags.Count - 1
                    .Flags.Add(newVal.Flags(intCount))
                Next

                .TwoWkOTStart = newVal.TwoWkOTStart
                .FourWkOTStart = newVal.FourWkOTStart
                .EightWkOTStart = newVal.EightWkOTStart

                For intCount = 0 To newVal.Groups.Count - 1
                    ' Each nested group is converted by ConvertToOldGroupFormat, and their order
                    ' is kept.
                    .Groups.Add(ConvertToOldGroupFormat(newVal.Groups(intCount)))
                Next

                .KeepWrapOnDayIndex = newVal.KeepWrapOnDayIndex
                .KeepWrapOnPubHols = newVal.KeepWrapOnPubHols
                .KeepWrappedPenaltiesOnSameDay = newVal.KeepWrappedPenaltiesOnSameDay

                For intCount = 0 To newVal.Roles.Count - 1
                    Dim Role As ObsaTo.Core.Role = newVal.Roles(intCount)
                    Dim newrole As New clGroups.clRole
                    ' Inside this With a leading dot writes to the new role, while the source is
                    ' read through Role.
                    With newrole

                        ' The optional allowance is split in two: its Set flag becomes
                        ' IsOptAllowance and its Value becomes OptAllowanceIsInput.
                        .IsOptAllowance = Role.OptAllow.Set
                        .OptAllowanceIsInput = Role.OptAllow.Value
                        .Accrue = Role.Accrue
                        .AccrueAdd = Role.AccrueAdd
                        .AccrueMult = Role.AccrueMult
                        .AllowBook = Role.AllowBook

                        For intCount1 = 0 To Role.ApplicGroups.Count - 1
                            .ApplicGroups.Add(Role.ApplicGroups(intCount1))
                        Next

                        .ApplicNotPH = Role.ApplicNotPH
                        .ApplicPHOnly = Role.ApplicPHOnly
                        .CountsToOT2Wkly = Role.CountsToOT2Wkly
                        .CountsToOT4Wkly = Role.CountsToOT4Wkly
                        .CountsToOT8Wkly = Role.CountsToOT8Wkly
                        .CountsToOTDaily = Role.CountsToOTDaily
                        .CountsToOTFN = Role.CountsToOTFN
                        .CountsToOTWeekly = Role.CountsToOTWeekly
                        .ExcludeFromTimesheets = Role.ExcludeFromTimesheets
                        ' This is also a numeric enum cast, like DSTOpt.
                        .InOT = CType(Role.InOT, modEnums.enmRoleOTOptions)
                        .IsLeave = Role.IsLeave
                        .IsWorked = Role.IsWorked
                        .LoadAddToBase = Role.LoadAddToBase
                        .LoadAddToTot = Role.LoadAddToTot
                        .LoadPC = Role.LoadPC

                        ' The array is sized to exactly Count. A count of 0 gives New Boolean(-1)
                        ' {}, which is an empty array rather than Nothing.
                        .NADays = New Boolean(Role.NADays.Count - 1) {}
                        For intCount1 = 0 To Role.NADays.Count - 1
                            .NADays(intCount1) = Role.NADays(intCount1)
                        Next

                        .Name = Role.Name
                        .NoHourlyAccrual = Role.NoHourlyAccrual
                        .NoRosterPrint = Role.NoRosterPrint
                        .OnTopOfSalary = Role.OnTopOfSalary

                        ' Each of the four rule lists goes through ConvertToOldRule into its own
                        ' matching list, so the lists stay separate and keep their order.
                        For intCount1 = 0 To Role.OTPHRules.Count - 1
                            .OTPHRules.Add(ConvertToOldRule(Role.OTPHRules(intCount1)))
                        Next

                        For intCount1 = 0 To Role.OTRules.Count - 1
                            .OTRules.Add(ConvertToOldRule(Role.OTRules(intCount1)))
                        Next

                        For intCount1 = 0 To Role.PHRules.Count - 1
                            .PHRules.Add(ConvertToOldRule(Role.PHRules(intCount1)))
                        Next

                        .RoleOpt = CType(Role.RoleOpt, modEnums.enmRoleOptions)

                        For intCount1 = 0 To Role.Rules.Count - 1
                            .Rules.Add(ConvertToOldRule(Role.Rules(intCount1)))
                        Next

                        .SendOnSMS = Role.SendOnSMS
                        .StretchWholeDay = Role.StretchWholeDay
                        .UseOTPHRules = Role.UseOTPHRules
                        .UsePHRules = Role.UsePHRules
                        .WageEasyPayRateCode = Role.WageEasyPayRateCode
                        ' NAExceptions is assigned as it stands, while the other lists are rebuilt
                        ' element by element.
                        .NAExceptions = Role.NAExceptions

                        For intCount1 = 0 To Role.AltMappings.Count - 1
                            ' Despite its name, Col holds one alternate mapping, the pair of an
                            ' original column and its replacement.
                            Dim Col As New clGroups.clRole.clAltMap
                            Col.NewCol = Role.AltMappings(intCount1).NewCol
                            Col.OrigCol = Role.AltMappings(intCount1).OrigCol
                            .AltMappings.Add(Col)
                        Next

                    End With
                    .Roles.Add(newrole)
                Next

                .RoundAccrualsToDP = newVal.RoundAccrualsToDP
                .Shifts24Hr = newVal.Shifts24Hr
                .UseTwoWkOT = newVal.UseTwoWkOT
                .UseFourWkOT = newVal.UseFourWkOT
                .UseEightWkOT = newVal.UseEightWkOT
                .UseMajorityDayForPenalties = newVal.UseMajorityDayForPenalties
                .WhenThereIsNoMajorityUseNextDay = newVal.WhenThereIsNoMajorityUseNextDay
                .MajorityNextDayOnDayIndex = newVal.MajorityNextDayOnDayIndex
                .ApplyWrapRulesToOT = newVal.ApplyWrapRulesToOT
                ' The meaning is inverted. For example, UseLegacyPHRules = True gives
                ' UseNewPHRules = False.
                .UseNewPHRules = Not newVal.UseLegacyPHRules

                ' LogBookCol is split like OptAllow: Value is copied even when Set is False, and
                ' UsesTravelLog records whether it was set.
                .LogBookTSCol = newVal.LogBookCol.Value
                .UsesTravelLog = newVal.LogBookCol.Set
            End With
            ' The caller receives a fully populated object that shares no collection objects with
            ' the input, except NAExceptions.
            Return retVal
        End Function
    End Module
End Namespace
