' Converts site-wide settings between the ObsaTo.Core.UserSettings model and the clSiteSettings
' and clStaffExt classes, in both directions. ConvertToclSiteSettingsForPrinting and
' ConvertToclAllowancesForPrinting build new objects from UserSettings and only read their input.
' ConvertFromclSiteSettings and ConvertFromclStaffExt write into an existing UserSettings object
' in place. Several flags are stored with opposite meaning on the two sides, so they are negated
' in both directions. Allowances are a dictionary keyed by name on one side and a list of named
' records on the other.
Imports ObsaTo.Core
Imports ObsaTo.Report
Imports SolriNia.Rello
Imports System.Threading.Thread
Imports System.ServiceModel
Imports System.ServiceModel.Description
Imports MemCompressor
Imports System.Web
Imports Renci.SshNet
Imports C1.C1Pdf

Namespace WelroDex.UserSettingsUtilsv2_0
Partial Public Module modAPIUserSettingsv2_0

    ''' <summary>
    ''' Fills a fresh clSiteSettings one member at a time, and any clSiteSettings member not
    ''' assigned here keeps its default. CheckUnassignedShift is never set here, although
    ''' ConvertFromclSiteSettings reads it, and OptAllow is set here but never read back.
    ''' </summary>
    Public Function ConvertToclSiteSettingsForPrinting(ByVal UserSettings As ObsaTo.Core.UserSettings) As clSiteSettings
        Dim clSS As New clSiteSettings
        Dim uSettings As ObsaTo.Core.UserSettings = UserSettings

        ' Walks Keys by index so each dictionary key becomes the clAllowance name; the list
        ' follows Keys order, and an empty dictionary gives an empty list.
        For cnt As Integer = 0 To uSettings.Allowances.Count - 1
            Dim a As String = uSettings.Allowances.Keys(cnt)
            Dim ae As ObsaTo.Core.Allowance = uSettings.Allowances(a)
            ' The constructor is positional: name, NoFlowToEndOfDay, JobCode, ParallelJobCode,
            ' Inactive, GPSx, GPSy. Changing the clAllowance signature means changing both this
            ' call and the one in ConvertToclAllowancesForPrinting.
            Dim ac As New clSiteSettings.clAllowance(a, ae.NoFlowToEndOfDay, ae.JobCode, ae.ParallelJobCode, ae.Inactive, ae.GPSx, ae.GPSy)
            clSS.Allowances.Add(ac)
            ' Only the local variable is cleared; the dictionary entry itself is untouched.
            ae = Nothing
        Next
        clSS.AllowDeptFilteringInTime = uSettings.Time.AllowDeptFiltering
        clSS.Breaks.InsertMinutes = uSettings.Breaks.InsertMins
        clSS.Breaks.InsertWhenLongerThan = uSettings.Breaks.InsertWhenLongerThan
        clSS.Breaks.Use = uSettings.Breaks.Use
        clSS.CentralRoleControl = uSettings.CentralRoleControl
        clSS.DisableShowingStaffFromFilter = uSettings.DisableShowStaffFromFilter
        clSS.EnableClockNotes = uSettings.EnableClockNotes
        clSS.HighlightAboveWageTolerance = uSettings.HighlightAboveWageTolerance
        clSS.InternetRosterNumberOfWeeksToPost = uSettings.INetRoster.NoOfWeeksToPost
        clSS.InternetRosterPassword = uSettings.INetRoster.Password
        clSS.InternetRosterUsername = uSettings.INetRoster.Username
        ' Inverted flag: SiteSettingsInitialised = True gives NotInitialised = False.
        clSS.NotInitialised = Not uSettings.SiteSettingsInitialised
        clSS.PromptForDeptAtClockon = uSettings.PromptDeptAtClockon
        clSS.PromptForRoleAtClockon = uSettings.PromptRoleAtClockon
        clSS.AutoAdjustMinutes = uSettings.AutoAdjustMins
        clSS.RotatingRosters.StartDate = uSettings.Rotations.StartDate
        clSS.RotatingRosters.Use = uSettings.Rotations.Use
        clSS.RotatingRosters.WeekCount = uSettings.Rotations.WeekCount
        clSS.LeaveTemplate.StartDate = uSettings.LeaveTemplates.StartDate
        clSS.LeaveTemplate.Use = uSettings.LeaveTemplates.Use
        clSS.LeaveTemplate.WeekCount = uSettings.LeaveTemplates.WeekCount
        clSS.SecondsForClockNotes = uSettings.SecsForClockNotes
        clSS.SetupComplete = uSettings.SetupComplete
        ' Inverted: HideSales = True gives ShowSales = False.
        clSS.ShowSales = Not uSettings.HideSales
        clSS.SiteLevelSalesByDepartment = uSettings.SiteLevelSalesByDept
        clSS.SnapPaid = uSettings.SnapPaid
        clSS.StartDateOfFirstTimesheet = uSettings.StartDateOfFirstTS
        ' A new clDefaultPay is assigned before its fields are filled, so the result does not
        ' reuse whatever DefaultPays object clSiteSettings started with.
        clSS.TCP.DefaultPays = New clSiteSettings.clDefaultPay
        ' BreakToler carries a Value and a Set flag: Value goes to BreakTolerance here, and Set
        ' goes to UseBreakTolerance a few lines below.
        clSS.TCP.DefaultPays.BreakTolerance = uSettings.Time.DefaultPays.BreakToler.Value
        clSS.TCP.DefaultPays.ClockInEarlyTolerance = uSettings.Time.DefaultPays.ClockInEarlyToler
        clSS.TCP.DefaultPays.ClockInTolerance = uSettings.Time.DefaultPays.ClockInToler
        clSS.TCP.DefaultPays.ClockOutLateTolerance = uSettings.Time.DefaultPays.ClockOutLateToler
        clSS.TCP.DefaultPays.ClockOutTolerance = uSettings.Time.DefaultPays.ClockOutToler
        clSS.TCP.DefaultPays.DefaultMethod = uSettings.Time.DefaultPays.Method
        clSS.TCP.DefaultPays.UseBreakTolerance = uSettings.Time.DefaultPays.BreakToler.Set
        ' RoleDeptAction lives under Time.DefaultPays in UserSettings but is a top-level member on
        ' clSiteSettings.
        clSS.EndOfDayActions = uSettings.Time.DefaultPays.RoleDeptAction
        ' ShowWhenLateMins splits the same way: Value becomes LateMinutes and Set becomes
        ' ShowWhenLate.
        clSS.TCP.LateMinutes = uSettings.Time.ShowWhenLateMins.Value
        clSS.TCP.ShowWhenLate = uSettings.Time.ShowWhenLateMins.Set
        ' In ShowYesterdaysEOD, Set maps to the on/off flag and Value maps to
        ' ShowYesterdaysEODBefore.
        clSS.TCP.ShowYesterdaysEOD = uSettings.Time.ShowYesterdaysEOD.Set
        clSS.TCP.ShowYesterdaysEODBefore = uSettings.Time.ShowYesterdaysEOD.Value
        clSS.UseLinkedRoles = uSettings.UseLinkedRoles
        ' Inverted: ShowGPInsteadOfSales = True gives UseSales = False.
        clSS.UseSales = Not uSettings.ShowGPInsteadOfSales
        clSS.WagePercentTolerance = uSettings.WagePcntTolerance
        clSS.OnlyShowWorkedHours = uSettings.Time.OnlyShowWorkedHours
        clSS.StaffOnboardingEnabled = uSettings.EnableOnboarding
        clSS.CentralControlOnboarding = uSettings.CentralControlOnboarding
        ' A Nothing list is replaced with an empty list, so the result always holds a list to
        ' iterate.
        clSS.OnboardingEmails = If(uSettings.OnboardingEmails, New List(Of String))
        clSS.UseRoleLinkingAtClock = uSettings.UseRoleLinkAtClock
        clSS.ClockRoleDeptMandatory = uSettings.ClockReqRoleDept
        clSS.EnableMobileClockProximityCheck = uSettings.Clock.Proximity.Use
        clSS.EnableMobileClockingByDefault = uSettings.Clock.EnableMobileClockingByDefault
        clSS.ProximitySiteGPSx = uSettings.Clock.Proximity.GPSx
        clSS.ProximitySiteGPSy = uSettings.Clock.Proximity.GPSy
        clSS.ProximityType = uSettings.Clock.Proximity.Type
        clSS.MobileClockProximityMeters = uSettings.Clock.Proximity.ToleranceMeters
        ' OptAllow is converted through AllowanceUtils.ToRecordList rather than copied directly.
        clSS.OptAllow = AllowanceHelpers.AllowanceUtils.ToRecordList(uSettings.OptAllow)
        clSS.TSNotesByDept = uSettings.TSNotesByDept
        clSS.AllowImportingClockTimes = uSettings.AllowImportingClockTimes
        clSS.AllowImportingLeave = uSettings.AllowImportingLeave
        clSS.Portal.CompareLveTplOnFirstPub = uSettings.Portal.CompareLveTplOnFirstPub
        clSS.Portal.LateClkAlert.PNtoEmp = uSettings.Portal.LateClkAlert.PNtoEmp
        clSS.BusinessName = uSettings.BusinessName
        ' Clears only the local alias; the caller's UserSettings object is unchanged.
        uSettings = Nothing
        Return clSS
    End Function

    ''' <summary>
    ''' Applies the same allowance mapping as the loop in ConvertToclSiteSettingsForPrinting, but to
    ''' a bare allowance dictionary.
    ''' </summary>
    Public Function ConvertToclAllowancesForPrinting(ByVal UserSettingsAllowance As ObsaTo.Core.APIDictionaryList(Of String, ObsaTo.Core.Allowance)) As clSiteSettings.clAllowances
        Dim clAs As New clSiteSettings.clAllowances
        ' Reads as "is not Nothing". A Nothing argument skips the loop, so the method returns an
        ' empty clAllowances rather than Nothing.
        If UserSettingsAllowance Is Nothing = False Then
            For c As Integer = 0 To UserSettingsAllowance.Count - 1
                Dim a As String = UserSettingsAllowance.Keys(c)
                Dim ae As ObsaTo.Core.Allowance = UserSettingsAllowance(a)
                Dim ac As New clSiteSettings.clAllowance(a, ae.NoFlowToEndOfDay, ae.JobCode, ae.ParallelJobCode, ae.Inactive, ae.GPSx, ae.GPSy)
                clAs.Add(ac)
                ae = Nothing
            Next
        End If


        Return clAs
    End Function


    ''' <summary>
    ''' Copies location-related clock settings from clStaffExt into the Clock section of the target.
    ''' The parameter is ByRef, but the code only changes members of the object and never reassigns
    ''' the variable.
    ''' </summary>
    Public Sub ConvertFromclStaffExt(ByRef IntoUserSettings As ObsaTo.Core.UserSettings, ByVal staffextNonAPI As clStaffExt)

        With IntoUserSettings
            .Clock.NoInterSiteClocks = staffextNonAPI.NoInterSiteClocks

            ' Replaces the abbreviation dictionary instead of merging into it, so location codes
            ' absent from staffextNonAPI do not survive.
            .Clock.LocAbbrevs = New ObsaTo.Core.APIDictionaryList(Of String, String)
            For c As Integer = 0 To staffextNonAPI.LocAbbrevs.Count - 1
                Dim LocationCode As String = staffextNonAPI.LocAbbrevs(c).Name
                ' Keyed by each entry's Name, with its Abbrev as the value.
                .Clock.LocAbbrevs(LocationCode) = staffextNonAPI.LocAbbrevs(c).Abbrev
            Next
            .Clock.ShowLocAbbrev = staffextNonAPI.ShowLocAbbrev
            .Clock.UseLocations = staffextNonAPI.UseLocations

        End With
    End Sub

    ''' <summary>
    ''' Reverses ConvertToclSiteSettingsForPrinting, writing every mapped value onto the existing
    ''' UserSettings object and applying the same negations and Value/Set pairings.
    ''' </summary>
    Public Sub ConvertFromclSiteSettings(ByRef IntoUserSettings As ObsaTo.Core.UserSettings, ByVal SiteSettings As clSiteSettings)
        ' This is an alias to the same object, so every assignment in the With block lands on the
        ' caller's UserSettings.
        Dim uSettings As ObsaTo.Core.UserSettings = IntoUserSettings

        With uSettings
            ' Emptying the dictionary first makes allowances removed from SiteSettings disappear,
            ' rather than leaving stale entries behind.
            .Allowances.Clear()
            For c As Integer = 0 To SiteSettings.Allowances.Count - 1
                ' Each record is fetched from the just-cleared dictionary by Name, and its fields
                ' are set on whatever object the indexer returns; no explicit Add call is made.
                Dim ae As ObsaTo.Core.Allowance = .Allowances(SiteSettings.Allowances(c).Name)
                ae.Inactive = SiteSettings.Allowances(c).Inactive
                ae.JobCode = SiteSettings.Allowances(c).JobCode
                ae.ParallelJobCode = SiteSettings.Allowances(c).ParallelJobCode
                ae.NoFlowToEndOfDay = SiteSettings.Allowances(c).DoesNotFlowToEndOfDay
                ae.GPSx = SiteSettings.Allowances(c).GPSx
                ae.GPSy = SiteSettings.Allowances(c).GPSy
            Next
            .Time.AllowDeptFiltering = SiteSettings.AllowDeptFilteringInTime
            .Breaks.InsertMins = SiteSettings.Breaks.InsertMinutes
            .Breaks.InsertWhenLongerThan = SiteSettings.Breaks.InsertWhenLongerThan
            .Breaks.Use = SiteSettings.Breaks.Use
            .CentralRoleControl = SiteSettings.CentralRoleControl
            .DisableShowStaffFromFilter = SiteSettings.DisableShowingStaffFromFilter
            .EnableClockNotes = SiteSettings.EnableClockNotes
            .HighlightAboveWageTolerance = SiteSettings.HighlightAboveWageTolerance
            .INetRoster.NoOfWeeksToPost = SiteSettings.InternetRosterNumberOfWeeksToPost
            .INetRoster.Password = SiteSettings.InternetRosterPassword
            .INetRoster.Username = SiteSettings.InternetRosterUsername
            ' Inverted: NotInitialised = False sets SiteSettingsInitialised = True.
            .SiteSettingsInitialised = Not SiteSettings.NotInitialised
            .PromptDeptAtClockon = SiteSettings.PromptForDeptAtClockon
            .PromptRoleAtClockon = SiteSettings.PromptForRoleAtClockon
            .ClockReqRoleDept = SiteSettings.ClockRoleDeptMandatory
            .AutoAdjustMins = SiteSettings.AutoAdjustMinutes
            .Rotations.StartDate = SiteSettings.RotatingRosters.StartDate
            .Rotations.Use = SiteSettings.RotatingRosters.Use
            .Rotations.WeekCount = SiteSettings.RotatingRosters.WeekCount
            .LeaveTemplates.StartDate = SiteSettings.LeaveTemplate.StartDate
            .LeaveTemplates.Use = SiteSettings.LeaveTemplate.Use
            .LeaveTemplates.WeekCount = SiteSettings.LeaveTemplate.WeekCount
            .SecsForClockNotes = SiteSettings.SecondsForClockNotes
            .SetupComplete = SiteSettings.SetupComplete
            ' Inverted: ShowSales = True sets HideSales = False.
            .HideSales = Not SiteSettings.ShowSales
            .SiteLevelSalesByDept = SiteSettings.SiteLevelSalesByDepartment
            .SnapPaid = SiteSettings.SnapPaid
            .StartDateOfFirstTS = SiteSettings.StartDateOfFirstTimesheet

            ' Rebuilds the BreakToler pair from BreakTolerance (Value) and UseBreakTolerance
            ' (Set).
            .Time.DefaultPays.BreakToler.Value = SiteSettings.TCP.DefaultPays.BreakTolerance
            .Time.DefaultPays.BreakToler.Set = SiteSettings.TCP.DefaultPays.UseBreakTolerance
            .Time.DefaultPays.ClockInEarlyToler = SiteSettings.TCP.DefaultPays.ClockInEarlyTolerance
            .Time.DefaultPays.ClockInToler = SiteSettings.TCP.DefaultPays.ClockInTolerance
            .Time.DefaultPays.ClockOutLateToler = SiteSettings.TCP.DefaultPays.ClockOutLateTolerance
            .Time.DefaultPays.ClockOutToler = SiteSettings.TCP.DefaultPays.ClockOutTolerance
            .Time.DefaultPays.Method = SiteSettings.TCP.DefaultPays.DefaultMethod
            ' EndOfDayActions is stored back under Time.DefaultPays, mirroring the earlier read.
            .Time.DefaultPays.RoleDeptAction = SiteSettings.EndOfDayActions
            ' Rebuilds ShowWhenLateMins from LateMinutes (Value) and ShowWhenLate (Set).
            .Time.ShowWhenLateMins.Value = SiteSettings.TCP.LateMinutes
            .Time.ShowWhenLateMins.Set = SiteSettings.TCP.ShowWhenLate
            .Time.ShowYesterdaysEOD.Set = SiteSettings.TCP.ShowYesterdaysEOD
            .Time.ShowYesterdaysEOD.Value = SiteSettings.TCP.ShowYesterdaysEODBefore
            .UseLinkedRoles = SiteSettings.UseLinkedRoles
            ' Inverted: UseSales = True sets ShowGPInsteadOfSales = False.
            .ShowGPInsteadOfSales = Not SiteSettings.UseSales

            .WagePcntTolerance = SiteSettings.WagePercentTolerance
            .Time.OnlyShowWorkedHours = SiteSettings.OnlyShowWorkedHours
            .EnableOnboarding = SiteSettings.StaffOnboardingEnabled
            ' The list reference is copied as-is, with no substitution for Nothing as in the
            ' opposite direction.
            .OnboardingEmails = SiteSettings.OnboardingEmails
            .CentralControlOnboarding = SiteSettings.CentralControlOnboarding
            .UseRoleLinkAtClock = SiteSettings.UseRoleLinkingAtClock

            .Clock.Proximity.Use = SiteSettings.EnableMobileClockProximityCheck
            .Clock.Proximity.GPSx = SiteSettings.ProximitySiteGPSx
            .Clock.Proximity.GPSy = SiteSettings.ProximitySiteGPSy
            .Clock.Proximity.Type = SiteSettings.ProximityType
            .Clock.Proximity.ToleranceMeters = SiteSettings.MobileClockProximityMeters
            ' Only set in this direction; ConvertToclSiteSettingsForPrinting does not fill
            ' CheckUnassignedShift.
            .Roster.CheckUnassignedShifts = SiteSettings.CheckUnassignedShift
            .Clock.EnableMobileClockingByDefault = SiteSettings.EnableMobileClockingByDefault

            ' The remaining assignments copy values straight across with no conversion.
            .TSNotesByDept = SiteSettings.TSNotesByDept
            .Portal.CompareLveTplOnFirstPub = SiteSettings.Portal.CompareLveTplOnFirstPub
            .Portal.LateClkAlert.PNtoEmp = SiteSettings.Portal.LateClkAlert.PNtoEmp
            .BusinessName = SiteSettings.BusinessName
        End With

    End Sub

End Module
End Namespace
