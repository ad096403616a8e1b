' Converts legacy column, role and rule objects into their ObsaTo.Core counterparts by copying
' each field onto a newly created target. Nested parts such as rule exceptions, times and spans
' are rebuilt as new objects rather than assigned across. _ConvertV0RoleToV2 calls
' _ConvertV0RuleToV2 for each entry in its four rule lists. StaffCodeToLongStr turns a non-numeric
' staff code into a string of digits.
Imports WelroDex.clGroups

Namespace WelroDex
Partial Public Class clsSiteFiles

#Region "Conversion of structures from WL1 to WL2/Online version"

    ''' <summary>
    ''' Copies a legacy pay-group column field by field into a new ObsaTo.Core column and returns
    ''' it.
    ''' </summary>
    Public Function _ConvertV0PayGroupColumnToV2(v1Col As clColumn) As ObsaTo.Core.PayGroup.Column
        Dim retV2 As ObsaTo.Core.PayGroup.Column
        retV2 = New ObsaTo.Core.PayGroup.Column

        With retV2
            .AddPCToCol = v1Col.AddPCToCol
            .Alias = v1Col.Alias
            .DefChecked = v1Col.DefChecked
            .ExclFromHrsPaid = v1Col.ExclFromHrsPaid
            .FixRate = v1Col.FixRate
            .Flags = New List(Of Boolean)
            ' Indices 0 to 100 are read, so at most 101 flags are copied. If the source has fewer
            ' flags, the read past its end throws and the empty Catch ends the loop, keeping only
            ' the flags read before that point.
            Try
                For i As Integer = 0 To 100
                    .Flags.Add(v1Col.Flags(i))
                Next
            Catch ex As Exception
            End Try
            .HideCentral = v1Col.HideCentral
            .InBudget = v1Col.InBudget
            .InclInHrsTot = v1Col.InclInHrsTot
            .IsDollars = v1Col.IsDollars
            .IsLeave = v1Col.IsLeave
            .IsManual = v1Col.IsManual
            .IsOpt = v1Col.IsOpt
            .LMFixRate = v1Col.LMFixRate
            .MapToMYOB = v1Col.MapToMYOB
            .MaxHrs = v1Col.MaxHrs
            .MaxIsPerPay = v1Col.MaxIsPerPay
            .MinHrs = v1Col.MinHrs
            .MinIsPerPay = v1Col.MinIsPerPay
            .Mult = v1Col.Mult
            .Name = v1Col.Name
            .NegForPayroll = v1Col.NegForPayroll
            .NoCasLoad = v1Col.NoCasLoad
            .NotToPayroll = v1Col.NotToPayroll
            .PayrollCode = v1Col.PayrollCode
            .PCToAdd = v1Col.PCToAdd
            .RoundUp = v1Col.RoundUp
            .UseAltRate = v1Col.UseAltRate
            .AltBaseRate = v1Col.AltBaseRate
            .WLPayrollOnly = v1Col.WLPayrollOnly
        End With

        Return retV2
    End Function

    ''' <summary>
    ''' Builds a new role from a legacy role, converting every rule in OTPHRules, OTRules, PHRules
    ''' and Rules through _ConvertV0RuleToV2 and keeping each list's order.
    ''' </summary>
    Public Function _ConvertV0RoleToV2(V1Role As clRole) As ObsaTo.Core.Role
        Dim retV2 As ObsaTo.Core.Role, V2Role As ObsaTo.Core.Role
        Dim aRule As clRule, AddRule As ObsaTo.Core.Rule
        Dim OTPHRules As List(Of ObsaTo.Core.Rule)
        Dim OTRules As List(Of ObsaTo.Core.Rule)
        Dim PHRules As List(Of ObsaTo.Core.Rule)
        Dim Rules As List(Of ObsaTo.Core.Rule)

        retV2 = New ObsaTo.Core.Role
        V2Role = retV2

        With V2Role
            .Accrue = V1Role.Accrue
            .AccrueAdd = V1Role.AccrueAdd
            .AccrueMult = V1Role.AccrueMult
            .AllowBook = V1Role.AllowBook
            .ApplicGroups = _comodMain.Clone(V1Role.ApplicGroups)
            .ApplicNotPH = V1Role.ApplicNotPH
            .ApplicPHOnly = V1Role.ApplicPHOnly
            .CountsToOT2Wkly = V1Role.CountsToOT2Wkly
            .CountsToOT4Wkly = V1Role.CountsToOT4Wkly
            .CountsToOT8Wkly = V1Role.CountsToOT8Wkly
            .CountsToOTDaily = V1Role.CountsToOTDaily
            .CountsToOTFN = V1Role.CountsToOTFN
            .CountsToOTWeekly = V1Role.CountsToOTWeekly
            .ExcludeFromTimesheets = V1Role.ExcludeFromTimesheets
            .InOT = V1Role.InOT
            .IsLeave = V1Role.IsLeave
            .IsWorked = V1Role.IsWorked
            .LoadAddToBase = V1Role.LoadAddToBase
            .LoadAddToTot = V1Role.LoadAddToTot
            .LoadPC = V1Role.LoadPC
            .NADays = V1Role.NADays
            .Name = V1Role.Name
            .NoHourlyAccrual = V1Role.NoHourlyAccrual
            .NoRosterPrint = V1Role.NoRosterPrint
            .OnTopOfSalary = V1Role.OnTopOfSalary

            ' The new list is attached to the role before it is filled. The local variable refers
            ' to that same list, so each Add lands in the role's property. The same pattern is
            ' used for the other three rule lists.
            .OTPHRules = New List(Of ObsaTo.Core.Rule)
            OTPHRules = .OTPHRules
            For Each aRule In V1Role.OTPHRules
                AddRule = _ConvertV0RuleToV2(aRule)
                OTPHRules.Add(AddRule)
            Next

            .OTRules = New List(Of ObsaTo.Core.Rule)
            OTRules = .OTRules
            For Each aRule In V1Role.OTRules
                AddRule = _ConvertV0RuleToV2(aRule)
                OTRules.Add(AddRule)
            Next

            .PHRules = New List(Of ObsaTo.Core.Rule)
            PHRules = .PHRules
            For Each aRule In V1Role.PHRules
                AddRule = _ConvertV0RuleToV2(aRule)
                PHRules.Add(AddRule)
            Next

            .RoleOpt = V1Role.RoleOpt

            .Rules = New List(Of ObsaTo.Core.Rule)
            Rules = .Rules
            For Each aRule In V1Role.Rules
                AddRule = _ConvertV0RuleToV2(aRule)
                Rules.Add(AddRule)
            Next

            .SendOnSMS = V1Role.SendOnSMS
            .StretchWholeDay = V1Role.StretchWholeDay
            .UseOTPHRules = V1Role.UseOTPHRules
            .UsePHRules = V1Role.UsePHRules
            .WageEasyPayRateCode = V1Role.WageEasyPayRateCode
        End With

        Return retV2

    End Function

    ''' <summary>
    ''' Creates a new rule from a legacy rule, rebuilding each exception and the span's start and
    ''' end times as new objects that copy only hour and minute.
    ''' </summary>
    Public Function _ConvertV0RuleToV2(V1Rule As clRule) As ObsaTo.Core.Rule
        Dim retV2 As ObsaTo.Core.Rule, V2Rule As ObsaTo.Core.Rule
        Dim AddExcepts As ObsaTo.Core.Except, ExceptRule As clExcept

        retV2 = New ObsaTo.Core.Rule
        V2Rule = retV2

        With V2Rule
            .Col = V1Rule.Col
            .Excep = New List(Of ObsaTo.Core.Except)
            ' Exceptions are converted one by one in source order, and each becomes a separate new
            ' Except.
            For Each ExceptRule In V1Rule.Excep
                AddExcepts = New ObsaTo.Core.Except
                With AddExcepts
                    .AddAlso = ExceptRule.AddAlso
                    .Col = ExceptRule.Col
                    .Hours = ExceptRule.Hours
                    ' Time and Time2 are created fresh and given the source hour and minute, so
                    ' the result holds no Time objects from the legacy rule.
                    .Time = New ObsaTo.Core.Time
                    With .Time
                        .Hour = ExceptRule.Time.Hour
                        .Minute = ExceptRule.Time.Minute
                    End With

                    .Time2 = New ObsaTo.Core.Time
                    With .Time2
                        .Hour = ExceptRule.Time2.Hour
                        .Minute = ExceptRule.Time2.Minute
                    End With
                    .Type = ExceptRule.Type
                End With

                .Excep.Add(AddExcepts)
            Next
            .IncludeOT = V1Rule.IncludeOT
            .NADays = V1Rule.NADays
            .NotCore = V1Rule.NotCore
            .OnlyCountInOT = V1Rule.OnlyCountInOT
            ' Both times are created before either is filled, and the start and end values then
            ' come from the legacy span.
            .Span = New ObsaTo.Core.Period
            With .Span
                .EndTime = New ObsaTo.Core.Time
                .StartTime = New ObsaTo.Core.Time
                With .StartTime
                    .Hour = V1Rule.Span.StartTime.Hour
                    .Minute = V1Rule.Span.StartTime.Minute
                End With

                With .EndTime
                    .Hour = V1Rule.Span.EndTime.Hour
                    .Minute = V1Rule.Span.EndTime.Minute
                End With
            End With
            .Subtract = V1Rule.Subtract
            .TimeType = V1Rule.TimeType
        End With

        Return retV2

    End Function

    ''' <summary>
    ''' Returns the code unchanged if it is numeric, contains a hyphen, or equals "week" in any
    ''' letter case. Otherwise it returns a weighted sum of character codes, and a code that is
    ''' empty after spaces are removed gives "0".
    ''' </summary>
    Function StaffCodeToLongStr(StaffCode As String) As String
        Dim i As Integer, j As Integer, PowerFactor As Integer, retDec As Long, CharValue As Long

        If IsNumeric(StaffCode) Then
            Return StaffCode
        ElseIf StaffCode.Contains("-") Then
            Return StaffCode
        ElseIf (StaffCode.ToLower = "week") Then
            Return StaffCode
        End If

        retDec = 0
        i = 1
        ' Spaces are removed before the length is measured, so both PowerFactor and the position
        ' weights use the compacted code.
        StaffCode = StaffCode.Replace(" ", "")
        ' With integer division, lengths 0 to 6 give 1, lengths 7 to 13 give 2, and so on. With a
        ' factor of 1 the total is multiplied by 10 before every character, and with 2 before
        ' every second character.
        PowerFactor = Len(StaffCode) \ 7 + 1
        ' Walks from the last character to the first, weighting each character code by its 1-based
        ' position from the left. For "AB" the factor is 1: 'B' gives 66*2=132, so the total is
        ' 0*10+132=132. Then 'A' gives 65*1=65, so the total is 132*10+65=1385, and "1385" is
        ' returned.
        For j = Len(StaffCode) - 1 To 0 Step -1
            CharValue = Asc(StaffCode(j))
            CharValue = CharValue * (j + 1)
            If i Mod PowerFactor = 0 Then retDec *= 10
            retDec += CharValue
            i += 1
        Next
        Return retDec.ToString
    End Function

#End Region

End Class
End Namespace
