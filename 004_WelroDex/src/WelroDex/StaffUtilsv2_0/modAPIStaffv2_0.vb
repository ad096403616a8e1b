' Converts an API staff list item into the staff entry used by the staff form, copying plain
' fields and splitting each optional value into a set flag and a value. It also copies the
' central-override flags and rebuilds the allowance, alternate-rate, custom, site and per-site
' lists. The function writes back to the item it is given: it fills in a missing EmpJob and, when
' a site-level override is on, may add a blank site record.
Imports WelroDex.StaffUtilsv2_0
Imports ObsaTo.Core
Imports ObsaTo.API
Imports System.Web.Script.Serialization
Imports WelroDex.BridaToAPIs

Namespace WelroDex.StaffUtilsv2_0
Partial Public Module modAPIStaffv2_0

#Region "New Staff"
    Private Function MapStaffItemToEntry(ByVal StaffItem As ObsaTo.Core.StaffListItem) As clStaff.Entry

        Dim ret As New clStaff.Entry

        ret.Code = StaffItem.Mongo_Id

        ret.Surname = StaffItem.Surname
        ret.FirstName = StaffItem.FirstName
        ret.FixedHours = StaffItem.FixedHours

        ' A missing EmpJob is replaced with a new OptionalString on the caller's item, so the
        ' Value and Set reads below do not fail.
        If StaffItem.EmpJob Is Nothing Then
            StaffItem.EmpJob = New ObsaTo.Core.OptionalString
        End If

        ret.EmpJob = StaffItem.EmpJob.Value
        ret.EnableEmpJob = StaffItem.EmpJob.Set
        ret.ExternalPayrollCode = StaffItem.ExternalPayrollCode
        ret.PayGroup = StaffItem.PayGroup
        ret.CostCentre = StaffItem.CostCentre
        ret.TABSLoc = StaffItem.ExternalPayrollLoc

        ret.BaseHourlyRate = StaffItem.BaseHourlyRate
        ret.OverrideOvertimeHours = StaffItem.OverrideOvertimeHours

        ret.AutoPay = StaffItem.AutoPay
        ret.UseLogBook = StaffItem.UseLogBook
        ret.UseManualMins = StaffItem.UseManualMins

        ' Copies the fixed slots 0 through 13, so both ManualMins arrays must hold at least 14
        ' elements.
        For r = 0 To 13
            ret.ManualMins(r) = StaffItem.ManualMins(r)
        Next

        ret.Gender = StaffItem.Gender
        ' UnknownDOB is the reverse of DOB.Set, and DOB.Value is copied even when it is not set.
        ret.UnknownDOB = Not StaffItem.DOB.Set
        ret.DOB = StaffItem.DOB.Value

        ret.HideOnReports = StaffItem.HideOnReports
        ret.DoNotShowOnTimesheet = StaffItem.HideOnTimesheet

        ret.ParallelPayrollCode = StaffItem.ParallelPayrollCode

        ret.IsContractor = StaffItem.IsContractor
        ret.IsNonPayrollEntry = StaffItem.IsNonPayroll
        ret.IsSupplier = StaffItem.IsSupplier

        ret.CentralOverrideMobileSet = StaffItem.CentralOverrides.Mobile
        ret.CentralOverrideMobileValue = StaffItem.MobileNo
        ret.CentralOverrideHideFromNonAdminUsersSet = StaffItem.CentralOverrides.HideFromNonAdminUsers
        ret.CentralOverrideHideFromNonAdminUsersValue = StaffItem.HideFromNonAdminUsers

        ret.CentralOverrideEmailSet = StaffItem.CentralOverrides.Email
        ret.CentralOverrideEmailValue = StaffItem.Email

        ret.CentralOverrideLimitHoursSet = StaffItem.CentralOverrides.MaxHours
        ret.CentralOverrideLimitHoursCheckValue = StaffItem.MaxHours.Set
        ret.CentralOverrideLimitHoursValue = StaffItem.MaxHours.Value

        ret.CentralOverrideExcludeFromBudgetSet = StaffItem.CentralOverrides.ExcludeFromBudget

        ' The per-site value is read only when the override is on. If SiteInfo is empty, a blank
        ' SiteInfo is added under the first site code, which needs Sites to have at least one
        ' entry. The value then comes from the first SiteInfo key, so only one site's setting
        ' reaches the entry.
        If StaffItem.CentralOverrides.ExcludeFromBudget Then

            If StaffItem.SiteInfo.Count = 0 Then
                StaffItem.SiteInfo(StaffItem.Sites(0)) = New SiteInfo
            End If

            ret.CentralOverrideExcludeFromBudgetValue = StaffItem.SiteInfo(StaffItem.SiteInfo.Keys(0)).ExcludeFromBudget
        End If

        ret.CentralOverrideHideOnClockListSet = StaffItem.CentralOverrides.HideOnClockList
        ' Follows the same pattern as the budget override above: a blank record is added if
        ' needed, and the value is read from the first SiteInfo key.
        If StaffItem.CentralOverrides.HideOnClockList Then
            If StaffItem.SiteInfo.Count = 0 Then
                StaffItem.SiteInfo(StaffItem.Sites(0)) = New SiteInfo
            End If
            ret.CentralOverrideHideOnClockListValue = StaffItem.SiteInfo(StaffItem.SiteInfo.Keys(0)).HideOnClockList
        End If

        ' Each allowance key becomes Name, and the amount mapped to that key becomes Amount.
        For x = 0 To StaffItem.DefaultAllows.Count - 1
            Dim da As New clStaff.clDefAllow
            da.Name = StaffItem.DefaultAllows.Keys(x)
            da.Amount = StaffItem.DefaultAllows(da.Name)
            ret.rawDefAllows.Add(da)
        Next

        For x = 0 To StaffItem.NotAllowed.Count - 1
            ret.rawNotEnt.Add(StaffItem.NotAllowed(x))
        Next

        ' Each column key is paired with that column's rate and its two payroll codes.
        For x = 0 To StaffItem.AltRates.Count - 1

            Dim a As New clStaff.clAltRate
            a.Column = StaffItem.AltRates.Keys(x)
            a.Rate = StaffItem.AltRates(a.Column).Rate
            a.PayrollCode = StaffItem.AltRates(a.Column).PayrollCode
            a.ParallelPayrollCode = StaffItem.AltRates(a.Column).ParallelPayrollCode
            ret.AltRates.Add(a)
        Next

        For x = 0 To StaffItem.Custom.Count - 1
            ret.Custom.Add(StaffItem.Custom(x))
        Next

        For x = 0 To StaffItem.Sites.Count - 1
            ret.Sites.Add(StaffItem.Sites(x))
        Next

        ' Builds one flare entry per SiteInfo key, including any blank record added above, so a
        ' site that had no info still gets an entry.
        For x = 0 To StaffItem.SiteInfo.Count - 1

            Dim flare As New clStaff.Entry.clFlareSettings

            Dim s As String = StaffItem.SiteInfo.Keys(x)

            flare.SiteCode = s
            'note 16/07/2020 added the following two lines of code to make the change log work.
            'the flare fields were not being copied to the form during edit
            flare.Onboarding = StaffItem.SiteInfo(s).Onboarding
            flare.FlareID = StaffItem.SiteInfo(s).FlareId

            flare.FlareEmploymentStatus = StaffItem.SiteInfo(s).FlareEmployStatus

            ret.Flare.Add(flare)
        Next

        ' Like the other optional values, each date is split into a set flag and a value, and the
        ' value is copied even when the flag is false.
        ret.QualificationDateSet = StaffItem.PayLevelAdjustDate.Set
        ret.QualificationDate = StaffItem.PayLevelAdjustDate.Value
        ret.Qualification = StaffItem.PayLevelAdjust
        ret.PayLevel = StaffItem.PayLevel
        ret.StartDateSet = StaffItem.StartDate.Set
        ret.StartDate = StaffItem.StartDate.Value
        ret.TermDateSet = StaffItem.TerminationDate.Set
        ret.TermDate = StaffItem.TerminationDate.Value

        Return ret

    End Function
#End Region

End Module
End Namespace
