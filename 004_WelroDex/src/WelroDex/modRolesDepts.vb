' Builds the role, allowance and department lists from which roster and timesheet columns are
' made, along with their text and fill colours. Each role list puts the allowances from
' SiteSettings.Allowances first, then adds the pay group roles that pass a booking filter, a
' duplicate-name check and a day-of-week check through NADays. The GetRoles variants also require
' the staff member's pay group to apply, and they drop excluded roles and roles whose
' alternate-rate columns give a zero rate. The clGroups overloads and the ObsaTo.Core overloads
' apply the same rules, but the ObsaTo.Core ones do their lookups through the
' PayGroupUtilsv2_0.modAPIPayGroupv2_0 helpers.
Namespace WelroDex
Public Module modRolesDepts

    'Returns a list of role names, allowance names + pay group roles based on StaffCode
    Public Function GetRoles(ByVal IncludeInactive As Boolean, payUse As clGroups.clPayGroup, stfUse As clStaff, StaffCode As String, ForDayIndex As Integer, Optional ForBookingOnly As Boolean = False, Optional ExcludedRolesForBooking As Boolean = False) As List(Of String)
        ' With ForBookingOnly the list starts empty, so the result holds only bookable roles;
        ' otherwise the allowance names come first, filtered by IncludeInactive, and roles are
        ' appended after them.
        Dim lst As New List(Of String)
        If Not (ForBookingOnly) Then
            lst = GetAllAllowanceNames(IncludeInactive)
        End If

        ' If the staff code is not found, the caller gets only the allowance names, or an empty
        ' list when ForBookingOnly is set.
        Dim stfIndex As Integer = stfUse.IndexOf(StaffCode, True)
        If stfIndex = -1 Then Return lst

        Dim StaffGroupUse As String = stfUse(stfIndex).PayGroup
        ' The staff member's pay group name is turned into an index into payUse.Groups, and that
        ' index is used later for the ApplicGroups test; a group that is not found gives the same
        ' early return as a missing staff code.
        Dim GroupIndex As Integer = payUse.IndexOfGroup(StaffGroupUse)
        If GroupIndex = -1 Then Return lst

        ' Each role is put through the filters below in payUse.Roles order, so the first role to
        ' pass wins when names repeat.
        For i = 0 To payUse.Roles.Count - 1
            Dim thisrole As clGroups.clRole = payUse.Roles(i)
            'Check against booking property
            Dim AppendRole As Boolean = True
            ' ExcludedRolesForBooking overrides ForBookingOnly and keeps only roles whose
            ' AllowBook is False. Without it, ForBookingOnly keeps only AllowBook roles, and when
            ' neither flag is set every role passes. For example, when both flags are True, a role
            ' with AllowBook True is dropped.
            If ExcludedRolesForBooking = True Then
                If thisrole.AllowBook = True Then
                    AppendRole = False
                End If
            Else
                AppendRole = Not ForBookingOnly OrElse thisrole.AllowBook
            End If
            ' Roles named in the staff member's rawNotEnt are dropped whatever the booking flags
            ' say; the Nothing test means staff with no such list skip this check.
            If Not stfUse(stfIndex).rawNotEnt Is Nothing AndAlso stfUse(stfIndex).rawNotEnt.Contains(payUse.Roles(i).Name) Then
                AppendRole = False
            End If
            ' A role that shares a name with an allowance or with a role already added is skipped,
            ' and the role must list the staff member's own pay group in ApplicGroups.
            If AppendRole AndAlso Not lst.Contains(thisrole.Name) AndAlso thisrole.ApplicGroups.Contains(payUse.Groups(GroupIndex).Name) Then
                ' apply check whether alt rate value has been specified and use it to eval bool
                Dim UseIt As Boolean = True
                ' For every column that has UseAltRate set and is used by this role, the staff
                ' member's alternate hourly rate as of Now must not be zero; the first zero rate
                ' rejects the role and ends the column scan.
                For c As Integer = 0 To payUse.Columns.Count - 1
                    ' Check that staff using column has its rate set
                    If payUse.Columns(c).UseAltRate AndAlso payUse.Roles(i).UsesColumn(payUse.Columns(c).Name) Then
                        If stfUse(stfIndex).GetAltHourlyRate(payUse.Columns(c).NameOrAltBaseRate, Now, True, "", "") = 0 Then
                            UseIt = False
                            Exit For
                        End If
                    End If
                Next
                ' check role availability for day of week
                If thisrole.NADays(ConvertDayIndexToMondayBasedDayIndex(GarviDex.StartingWeekDayIndex, ForDayIndex Mod 7)) Then
                    UseIt = False
                End If

                If UseIt = True Then
                    lst.Add(thisrole.Name)
                End If
            End If
            thisrole = Nothing
        Next

        Return lst
    End Function


    'Returns a list of role names, allowance names + pay group roles based on StaffCode v2.0.3 and 2.1 api difference
    Public Function GetRolesAPIv2_0(ByVal IncludeInactive As Boolean, payUse As ObsaTo.Core.PayGroup, stfUse As clStaff, StaffCode As String, ForDayIndex As Integer, Optional ForBookingOnly As Boolean = False, Optional ExcludedRolesForBooking As Boolean = False) As List(Of String)
        ' Works the same way as GetRoles, but on an ObsaTo.Core.PayGroup, so the group lookup, the
        ' column-use test and the alternate base rate name go through helper functions rather than
        ' instance methods.
        Dim lst As New List(Of String)
        If Not (ForBookingOnly) Then
            lst = GetAllAllowanceNames(IncludeInactive)
        End If

        Dim stfIndex As Integer = stfUse.IndexOf(StaffCode, True)
        If stfIndex = -1 Then Return lst

        Dim StaffGroupUse As String = stfUse(stfIndex).PayGroup
        ' The helper returns -1 for an unknown group, just as clPayGroup.IndexOfGroup does, which
        ' leads to the same early return of allowances only.
        Dim GroupIndex As Integer = PayGroupUtilsv2_0.modAPIPayGroupv2_0.IndexOfGroup(payUse, StaffGroupUse)
        If GroupIndex = -1 Then Return lst

        For i = 0 To payUse.Roles.Count - 1
            Dim thisrole As ObsaTo.Core.Role = payUse.Roles(i)
            'Check against booking property
            Dim AppendRole As Boolean = True
            If ExcludedRolesForBooking = True Then
                If thisrole.AllowBook = True Then
                    AppendRole = False
                End If
            Else
                ' The booking filter is the same as in GetRoles: ExcludedRolesForBooking wins, and
                ' otherwise ForBookingOnly keeps only roles with AllowBook set.
                AppendRole = Not ForBookingOnly OrElse thisrole.AllowBook
            End If
            If Not stfUse(stfIndex).rawNotEnt Is Nothing AndAlso stfUse(stfIndex).rawNotEnt.Contains(payUse.Roles(i).Name) Then
                AppendRole = False
            End If

            If AppendRole AndAlso Not lst.Contains(thisrole.Name) AndAlso thisrole.ApplicGroups.Contains(payUse.Groups(GroupIndex).Name) Then
                ' apply check whether alt rate value has been specified and use it to eval bool
                Dim UseIt As Boolean = True
                For c As Integer = 0 To payUse.Columns.Count - 1
                    ' Check that staff using column has its rate set
                    If payUse.Columns(c).UseAltRate AndAlso PayGroupUtilsv2_0.modAPIPayGroupv2_0.RoleUsesColumn(payUse.Roles(i), payUse.Columns(c).Name) Then
                        If stfUse(stfIndex).GetAltHourlyRate(PayGroupUtilsv2_0.modAPIPayGroupv2_0.NameOrAltBaseRate(payUse.Columns(c)), Now, True, "", "") = 0 Then
                            UseIt = False
                            Exit For
                        End If
                    End If
                Next
                ' check role availability for day of week
                If thisrole.NADays(ConvertDayIndexToMondayBasedDayIndex(GarviDex.StartingWeekDayIndex, ForDayIndex Mod 7)) Then
                    UseIt = False
                End If

                If UseIt = True Then
                    lst.Add(thisrole.Name)
                End If
            End If
            thisrole = Nothing
        Next

        Return lst
    End Function

    'Returns a list of role names, allowance names + pay group roles without consideration to staff roles.
    Public Function AllRoleNamesAPIv1_0(ByVal IncludeInactive As Boolean, payUse As clGroups.clPayGroup, ForTimesheet As Boolean, ForDayIndex As Integer, Optional ForBookingOnly As Boolean = False) As List(Of RosterStripAPIv1_0.RoleInfo)
        ' Unlike GetRoles, no staff or group test is applied, so every role in the pay group can
        ' appear; each entry carries a public holiday rule along with its name.
        Dim lst As New List(Of RosterStripAPIv1_0.RoleInfo)
        If Not (ForBookingOnly) Then
            ' Allowances are always given APPLICABLE_PUB_HOLS_AND_NORMAL, and an inactive one is
            ' included only when IncludeInactive is set.
            For i As Integer = 0 To SiteSettings.Allowances.Count - 1
                If SiteSettings.Allowances(i).Inactive = False OrElse IncludeInactive = True Then
                    lst.Add(New RosterStripAPIv1_0.RoleInfo(SiteSettings.Allowances(i).Name, enmPubHolRules.APPLICABLE_PUB_HOLS_AND_NORMAL))
                End If
            Next
        End If

        For i = 0 To payUse.Roles.Count - 1
            Dim thisrole As clGroups.clRole = payUse.Roles(i)
            If Not ForBookingOnly OrElse thisrole.AllowBook Then
                Dim AlreadyListed As Boolean = False
                ' lst holds RoleInfo objects, so the duplicate check scans them by Name; it
                ' catches both allowances and earlier roles with the same name.
                For t = 0 To lst.Count - 1
                    If lst(t).Name = thisrole.Name Then
                        AlreadyListed = True
                        Exit For
                    End If
                Next
                If AlreadyListed = False Then
                    ' The same Mod 7 and Monday-based conversion as GetRoles; roles marked
                    ' unavailable on that day are left out entirely.
                    If thisrole.NADays(ConvertDayIndexToMondayBasedDayIndex(GarviDex.StartingWeekDayIndex, ForDayIndex Mod 7)) = False Then
                        Dim PHRule As enmPubHolRules = enmPubHolRules.APPLICABLE_PUB_HOLS_AND_NORMAL
                        ' ApplicPHOnly is tested first, so a role with both ApplicPHOnly and
                        ' ApplicNotPH set gets APPLICABLE_PUB_HOLS_ONLY.
                        If thisrole.ApplicPHOnly Then
                            PHRule = enmPubHolRules.APPLICABLE_PUB_HOLS_ONLY
                        ElseIf thisrole.ApplicNotPH Then
                            PHRule = enmPubHolRules.APPLICABLE_NORMAL_ONLY
                        End If
                        lst.Add(New RosterStripAPIv1_0.RoleInfo(thisrole.Name, PHRule))
                    End If
                End If
            End If
            thisrole = Nothing
        Next

        Return lst
    End Function

    'Returns a list of role names, allowance names + pay group roles without consideration to staff roles. v2.0.3 and 2.1 api difference
    Public Function AllRoleNamesAPIv2_0(ByVal IncludeInactive As Boolean, payUse As ObsaTo.Core.PayGroup, ForTimesheet As Boolean, ForDayIndex As Integer, Optional ForBookingOnly As Boolean = False) As List(Of RosterStripAPIv2_0.RoleInfo)
        ' The v2.0 RoleInfo takes two more Booleans. Allowances pass True then False, and roles
        ' pass False then their OptAllow.Set value, so the third argument tells allowances apart
        ' from roles.
        Dim lst As New List(Of RosterStripAPIv2_0.RoleInfo)
        If Not (ForBookingOnly) Then
            For i As Integer = 0 To SiteSettings.Allowances.Count - 1
                If SiteSettings.Allowances(i).Inactive = False OrElse IncludeInactive = True Then
                    lst.Add(New RosterStripAPIv2_0.RoleInfo(SiteSettings.Allowances(i).Name, enmPubHolRules.APPLICABLE_PUB_HOLS_AND_NORMAL, True, False))
                End If
            Next
        End If

        For i = 0 To payUse.Roles.Count - 1
            Dim thisrole As ObsaTo.Core.Role = payUse.Roles(i)
            ' The filters match AllRoleNamesAPIv1_0: booking, then duplicate name, then day
            ' availability, then the public holiday rule.
            If Not ForBookingOnly OrElse thisrole.AllowBook Then
                Dim AlreadyListed As Boolean = False
                For t = 0 To lst.Count - 1
                    If lst(t).Name = thisrole.Name Then
                        AlreadyListed = True
                        Exit For
                    End If
                Next
                If AlreadyListed = False Then
                    If thisrole.NADays(ConvertDayIndexToMondayBasedDayIndex(GarviDex.StartingWeekDayIndex, ForDayIndex Mod 7)) = False Then
                        Dim PHRule As enmPubHolRules = enmPubHolRules.APPLICABLE_PUB_HOLS_AND_NORMAL
                        If thisrole.ApplicPHOnly Then
                            PHRule = enmPubHolRules.APPLICABLE_PUB_HOLS_ONLY
                        ElseIf thisrole.ApplicNotPH Then
                            PHRule = enmPubHolRules.APPLICABLE_NORMAL_ONLY
                        End If
                        ' When the custom UsesOptAllow setting is on, every role that passes is
                        ' added and carries its OptAllow.Set value. When it is off, roles with
                        ' OptAllow.Set are left out, so the last argument is always False in that
                        ' branch.
                        If GarviDex.Custom.UsesOptAllow Then
                            lst.Add(New RosterStripAPIv2_0.RoleInfo(thisrole.Name, PHRule, False, thisrole.OptAllow.Set))
                        Else
                            If thisrole.OptAllow.Set = False Then lst.Add(New RosterStripAPIv2_0.RoleInfo(thisrole.Name, PHRule, False, thisrole.OptAllow.Set))
                        End If
                    End If
                End If
            End If
            thisrole = Nothing
        Next

        Return lst
    End Function

    'Returns a list of role names, allowance names + pay group roles without consideration to staff roles.
    Public Function AllRoleNames(ByVal IncludeInactive As Boolean, payUse As clGroups.clPayGroup, ForTimesheet As Boolean, ForDayIndex As Integer, Optional ForBookingOnly As Boolean = False) As List(Of RosterStrip.RoleInfo)
        ' Gives the same selection and ordering as AllRoleNamesAPIv1_0, but builds
        ' RosterStrip.RoleInfo entries for the clGroups pay group.
        Dim lst As New List(Of RosterStrip.RoleInfo)
        If Not (ForBookingOnly) Then
            For i As Integer = 0 To SiteSettings.Allowances.Count - 1
                If SiteSettings.Allowances(i).Inactive = False OrElse IncludeInactive = True Then
                    lst.Add(New RosterStrip.RoleInfo(SiteSettings.Allowances(i).Name, enmPubHolRules.APPLICABLE_PUB_HOLS_AND_NORMAL))
                End If
            Next
        End If

        For i = 0 To payUse.Roles.Count - 1
            Dim thisrole As clGroups.clRole = payUse.Roles(i)
            If Not ForBookingOnly OrElse thisrole.AllowBook Then
                Dim AlreadyListed As Boolean = False
                For t = 0 To lst.Count - 1
                    If lst(t).Name = thisrole.Name Then
                        AlreadyListed = True
                        Exit For
                    End If
                Next
                If AlreadyListed = False Then
                    ' A role unavailable on the folded day index is dropped before its public
                    ' holiday rule is worked out.
                    If thisrole.NADays(ConvertDayIndexToMondayBasedDayIndex(GarviDex.StartingWeekDayIndex, ForDayIndex Mod 7)) = False Then
                        Dim PHRule As enmPubHolRules = enmPubHolRules.APPLICABLE_PUB_HOLS_AND_NORMAL
                        If thisrole.ApplicPHOnly Then
                            PHRule = enmPubHolRules.APPLICABLE_PUB_HOLS_ONLY
                        ElseIf thisrole.ApplicNotPH Then
                            PHRule = enmPubHolRules.APPLICABLE_NORMAL_ONLY
                        End If
                        lst.Add(New RosterStrip.RoleInfo(thisrole.Name, PHRule))
                    End If
                End If
            End If
            thisrole = Nothing
        Next

        Return lst
    End Function


    'Returns a list of role column text colours, allowance names + pay group roles without consideration to staff roles
    Public Function AllRoleTextColoursAPIv2_0(ByVal IncludeInactive As Boolean, payUse As ObsaTo.Core.PayGroup, ForTimesheet As Boolean, ForDayIndex As Integer, Optional ForBookingOnly As Boolean = False) As List(Of Color)
        ' Of the two colours from GetRoleColours, the first goes into this text colour list;
        ' allowances are filtered by IncludeInactive just as in the name lists.
        Dim lst As New List(Of Color)
        If Not (ForBookingOnly) Then
            For i As Integer = 0 To SiteSettings.Allowances.Count - 1
                With SiteSettings.Allowances(i)
                    If .Inactive = False OrElse IncludeInactive = True Then
                        Dim c1 As Color, c2 As Color
                        Colours.GetRoleColours(.Name, c1, c2)
                        lst.Add(c1)
                    End If
                End With
            Next
        End If

        ' Names tracks role names only, so a duplicate is skipped only among roles; allowance
        ' names are never added to it.
        Dim Names As New List(Of String)
        For i = 0 To payUse.Roles.Count - 1
            Dim thisrole As ObsaTo.Core.Role = payUse.Roles(i)
            If Not ForBookingOnly OrElse thisrole.AllowBook Then
                ' The booking flag and day availability are tested exactly as in
                ' AllRoleNamesAPIv2_0, but the UsesOptAllow setting plays no part here.
                If Names.Contains(thisrole.Name) = False AndAlso thisrole.NADays(ConvertDayIndexToMondayBasedDayIndex(GarviDex.StartingWeekDayIndex, ForDayIndex Mod 7)) = False Then
                    Dim c1 As Color, c2 As Color
                    ' Role colours come from GetPayGroupColColours, while allowance colours come
                    ' from GetRoleColours; the first out value is kept as the text colour.
                    Colours.GetPayGroupColColours(thisrole.Name, c1, c2)
                    lst.Add(c1)
                    Names.Add(thisrole.Name)

                End If
            End If
            thisrole = Nothing
        Next

        Return lst
    End Function


    'Returns a list of role column text colours, allowance names + pay group roles without consideration to staff roles
    Public Function AllRoleTextColours(ByVal IncludeInactive As Boolean, payUse As clGroups.clPayGroup, ForTimesheet As Boolean, ForDayIndex As Integer, Optional ForBookingOnly As Boolean = False) As List(Of Color)
        ' The clGroups counterpart of AllRoleTextColoursAPIv2_0, using the same filters and order.
        Dim lst As New List(Of Color)
        If Not (ForBookingOnly) Then
            For i As Integer = 0 To SiteSettings.Allowances.Count - 1
                With SiteSettings.Allowances(i)
                    If .Inactive = False OrElse IncludeInactive = True Then
                        Dim c1 As Color, c2 As Color
                        Colours.GetRoleColours(.Name, c1, c2)
                        lst.Add(c1)
                    End If
                End With
            Next
        End If

        Dim Names As New List(Of String)
        For i = 0 To payUse.Roles.Count - 1
            Dim thisrole As clGroups.clRole = payUse.Roles(i)
            If Not ForBookingOnly OrElse thisrole.AllowBook Then
                If Names.Contains(thisrole.Name) = False AndAlso thisrole.NADays(ConvertDayIndexToMondayBasedDayIndex(GarviDex.StartingWeekDayIndex, ForDayIndex Mod 7)) = False Then
                    Dim c1 As Color, c2 As Color
                    ' The first colour returned for the role is the text colour; the second is
                    ' discarded here.
                    Colours.GetPayGroupColColours(thisrole.Name, c1, c2)
                    lst.Add(c1)
                    Names.Add(thisrole.Name)

                End If
            End If
            thisrole = Nothing
        Next

        Return lst
    End Function

    'Returns a list of role column fill colours, allowance names + pay group roles without consideration to staff roles
    Public Function AllRoleFillColoursAPIv2_0(ByVal IncludeInactive As Boolean, payUse As ObsaTo.Core.PayGroup, ForTimesheet As Boolean, ForDayIndex As Integer, Optional ForBookingOnly As Boolean = False) As List(Of Color)
        ' Follows AllRoleTextColoursAPIv2_0 step for step but keeps the second colour from each
        ' lookup, which is the fill colour.
        Dim lst As New List(Of Color)
        If Not (ForBookingOnly) Then
            For i As Integer = 0 To SiteSettings.Allowances.Count - 1
                If SiteSettings.Allowances(i).Inactive = False OrElse IncludeInactive = True Then
                    Dim c1 As Color, c2 As Color
                    Colours.GetRoleColours(SiteSettings.Allowances(i).Name, c1, c2)
                    lst.Add(c2)
                End If
            Next
        End If

        ' As in the text colour lists, duplicates are tracked only among role names.
        Dim Names As New List(Of String)
        For i = 0 To payUse.Roles.Count - 1
            Dim thisrole As ObsaTo.Core.Role = payUse.Roles(i)
            If Not ForBookingOnly OrElse thisrole.AllowBook Then
                If Names.Contains(thisrole.Name) = False AndAlso thisrole.NADays(ConvertDayIndexToMondayBasedDayIndex(GarviDex.StartingWeekDayIndex, ForDayIndex Mod 7)) = False Then
                    Dim c1 As Color, c2 As Color
                    Colours.GetPayGroupColColours(thisrole.Name, c1, c2)
                    ' The second out value from GetPayGroupColColours is the fill colour.
                    lst.Add(c2)
                    Names.Add(thisrole.Name)
                End If
            End If
            thisrole = Nothing
        Next

        Return lst
    End Function

    'Returns a list of role column fill colours, allowance names + pay group roles without consideration to staff roles
    Public Function AllRoleFillColours(ByVal IncludeInactive As Boolean, payUse As clGroups.clPayGroup, ForTimesheet As Boolean, ForDayIndex As Integer, Optional ForBookingOnly As Boolean = False) As List(Of Color)
        ' The clGroups counterpart of AllRoleFillColoursAPIv2_0, keeping the second colour from
        ' each lookup.
        Dim lst As New List(Of Color)
        If Not (ForBookingOnly) Then
            For i As Integer = 0 To SiteSettings.Allowances.Count - 1
                If SiteSettings.Allowances(i).Inactive = False OrElse IncludeInactive = True Then
                    Dim c1 As Color, c2 As Color
                    Colours.GetRoleColours(SiteSettings.Allowances(i).Name, c1, c2)
                    lst.Add(c2)
                End If
            Next
        End If

        ' Role names already coloured are recorded so that a repeated role name in payUse.Roles
        ' adds only one fill colour.
        Dim Names As New List(Of String)
        For i = 0 To payUse.Roles.Count - 1
            Dim thisrole As clGroups.clRole = payUse.Roles(i)
            If Not ForBookingOnly OrElse thisrole.AllowBook Then
                If Names.Contains(thisrole.Name) = False AndAlso thisrole.NADays(ConvertDayIndexToMondayBasedDayIndex(GarviDex.StartingWeekDayIndex, ForDayIndex Mod 7)) = False Then
                    Dim c1 As Color, c2 As Color
                    Colours.GetPayGroupColColours(thisrole.Name, c1, c2)
                    lst.Add(c2)
                    Names.Add(thisrole.Name)
                End If
            End If
            thisrole = Nothing
        Next

        Return lst
    End Function

    'Returns a string array of dept names
    Public Function AllDeptNames() As String()
        ' When GarviDex.Departments is empty, the array is left as Nothing rather than made
        ' zero-length, so callers must test for Nothing before reading a length.
        Dim Lst() As String = Nothing

        If GarviDex.Departments.Count > 0 Then
            ' The array is sized to the department count and filled in department order, which the
            ' colour arrays below also follow.
            ReDim Lst(GarviDex.Departments.Count - 1)
            For i = 0 To GarviDex.Departments.Count - 1
                Lst(i) = GarviDex.Departments(i).Name
            Next
        End If

        Return Lst
    End Function

    'Returns a color array of dept text colours
    Public Function AllDeptTextColours() As Color()
        ' c1 and c2 are reused on every pass, and GetDeptColours refills both of them for each
        ' department.
        Dim c1 As Color, c2 As Color
        Dim Lst() As Color = Nothing

        ' Returns Nothing when there are no departments. Entries follow GarviDex.Departments order,
        ' matching AllDeptNames index for index.
        If GarviDex.Departments.Count > 0 Then
            ReDim Lst(GarviDex.Departments.Count - 1)
            For i = 0 To GarviDex.Departments.Count - 1
                Colours.GetDeptColours(GarviDex.Departments(i).Name, c1, c2)
                ' The first colour from GetDeptColours is the text colour.
                Lst(i) = c1
            Next
        End If


        Return Lst
    End Function

    'Returns a color array of dept Fill colours
    Public Function AllDeptFillColours() As Color()
        ' As in AllDeptTextColours, the out variables are shared across passes and the array stays
        ' Nothing when there are no departments.
        Dim c1 As Color, c2 As Color
        Dim Lst() As Color = Nothing
        ' Returns Nothing when there are no departments. Entries follow GarviDex.Departments order,
        ' matching AllDeptNames index for index.
        If GarviDex.Departments.Count > 0 Then
            ReDim Lst(GarviDex.Departments.Count - 1)
            For i = 0 To GarviDex.Departments.Count - 1
                Colours.GetDeptColours(GarviDex.Departments(i).Name, c1, c2)
                ' The second colour from GetDeptColours is the fill colour.
                Lst(i) = c2
            Next
        End If

        Return Lst
    End Function

    'Returns a list of allowance names minus inactive if needed
    Public Function GetAllAllowanceNames(ByVal IncludeInactive As Boolean) As List(Of String)
        ' Names are kept in SiteSettings.Allowances order, with no duplicate check. GetRoles and
        ' GetRolesAPIv2_0 build their result on top of this list, so allowance names always come
        ' before role names there.
        Dim lst As New List(Of String)

        For i = 0 To SiteSettings.Allowances.Count - 1
            ' An inactive allowance is left out unless IncludeInactive is True; an empty allowance
            ' collection gives an empty list, never Nothing.
            If SiteSettings.Allowances(i).Inactive = False OrElse IncludeInactive = True Then
                lst.Add(SiteSettings.Allowances(i).Name)
            End If
        Next

        Return lst
    End Function
End Module
End Namespace
