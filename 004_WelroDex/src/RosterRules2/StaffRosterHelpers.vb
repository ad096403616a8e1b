' Maps a staff collection into WelroDex.clStaffExt records and offers read and write helpers for
' single staff fields kept in the shared StaffAPI.Items list. Nearly every helper scans
' StaffAPI.Items in order, picks the entry whose Code equals the given staff code, and reads or
' writes one property, either on the staff item itself or under SiteInfo(SiteName) for one site.
' When no code matches, getters fall back to a default (False, 0, "", -1, a new empty collection,
' Now or a default DateTime) and setters change nothing. Department lookups fall back to the first
' GarviDex department, and the shift-template helpers turn ObsaTo.Core templates into WelroDex
' templates with minutes-since-midnight values. StaffAPI must be filled before any call; only
' GetQualifications checks it for Nothing.
Imports ObsaTo.Core
Imports WelroDex
Imports WelroDex.Cloud.Session

Namespace RosterRules2

''' <summary>
''' Module members are implicitly Shared, so code that imports RosterRules2 calls these helpers
''' without a qualifier, and they all work on the same StaffAPI and GarviDex state.
''' </summary>
Module StaffRosterHelpers

    ''' <summary>
    ''' Builds one clStaffExt.Entry per item of StaffObject, in the same order, so retData.Items(i)
    ''' describes StaffObject.Items(i). Fields stored per site are read from SiteInfo(SiteName); the
    ''' others come from the item itself. Departments, location IDs, qualifications and shift
    ''' templates are copied into new lists rather than shared with the source.
    ''' </summary>
    Public Function BuildStaffExt(ByVal SiteName As String, ByVal StaffObject As ObsaTo.Core.StaffList) As WelroDex.clStaffExt
        Dim retData As New WelroDex.clStaffExt

        For x As Integer = 0 To StaffObject.Items.Count - 1
            Dim Entry As New WelroDex.clStaffExt.Entry
            ' CInt narrows ScannerId to Integer; a value that can't be converted or lies outside
            ' the Int32 range raises an exception and stops the whole build.
            Entry.ScannerID = CInt(StaffObject.Items(x).ScannerId)
            Entry.AllowMobileClock = StaffObject.Items(x).AllowMobileClock
            Entry.AlwaysShowOnEOD = StaffObject.Items(x).SiteInfo(SiteName).AlwaysShowOnEOD
            Entry.ClockWithPassword = StaffObject.Items(x).ClockWithPassword
            Entry.Code = StaffObject.Items(x).Code

            ' Departments are copied one by one into a fresh List, so adding or removing names on
            ' the result leaves the site's department collection untouched.
            Dim DeptList As List(Of String) = New List(Of String)
            For dept As Integer = 0 To StaffObject.Items(x).SiteInfo(SiteName).Departments.Count - 1
                DeptList.Add(StaffObject.Items(x).SiteInfo(SiteName).Departments(dept))
            Next
            Entry.Departments = DeptList

            Entry.DispName = StaffObject.Items(x).SiteInfo(SiteName).DispName
            ' The min-hours flag and its value travel separately: DoMinHours takes MinHours.Set
            ' here, while MinHoursValue is filled further down from MinHours.Value.
            Entry.DoMinHours = StaffObject.Items(x).MinHours.Set
            Entry.Email = StaffObject.Items(x).Email

            Entry.EmployeeQualifications = New List(Of WelroDex.clStaffExt.clEmployeeQualifications)

            For i As Integer = 0 To StaffObject.Items(x).SiteInfo(SiteName).Qualifications.Count - 1
                Dim qul As WelroDex.clStaffExt.clEmployeeQualifications = New WelroDex.clStaffExt.clEmployeeQualifications

                ' Qualifications are walked by position: the i-th key is fetched and then used to
                ' look up its record, so each key yields exactly one clEmployeeQualifications
                ' entry.
                Dim qKey As String = StaffObject.Items(x).SiteInfo(SiteName).Qualifications.Keys(i)

                qul.QualificationCode = qKey
                qul.QualificationAttained = StaffObject.Items(x).SiteInfo(SiteName).Qualifications.Item(qKey).Attained.Value
                qul.QualificationExpire = StaffObject.Items(x).SiteInfo(SiteName).Qualifications.Item(qKey).Expiry.Value
                Entry.EmployeeQualifications.Add(qul)
            Next

            Entry.ExcludeFromBudget = StaffObject.Items(x).SiteInfo(SiteName).ExcludeFromBudget
            Entry.hideFromNonAdminUsers = StaffObject.Items(x).HideFromNonAdminUsers
            Entry.HideOnClockList = StaffObject.Items(x).SiteInfo(SiteName).HideOnClockList
            Entry.HideOnPrintedRoster = StaffObject.Items(x).SiteInfo(SiteName).HideOnPrintedRoster
            Entry.KeyTagID = StaffObject.Items(x).KeyTagID
            ' DoLimitHours and LimitHoursValue come from MaxHours; the flag is copied even when
            ' the value is zero, and the value is copied even when the flag is False.
            Entry.DoLimitHours = StaffObject.Items(x).MaxHours.Set
            Entry.LimitHoursValue = StaffObject.Items(x).MaxHours.Value

            Entry.LocIDs = New List(Of Integer)
            For l As Integer = 0 To StaffObject.Items(x).SiteInfo(SiteName).LocIDs.Count - 1
                ' Each location ID is converted with CInt, so a value that can't fit an Integer
                ' throws here.
                Entry.LocIDs.Add(CInt(StaffObject.Items(x).SiteInfo(SiteName).LocIDs(l)))
            Next

            Entry.MinHoursValue = StaffObject.Items(x).MinHours.Value
            Entry.MobileClockPassword = StaffObject.Items(x).MobileClockPassword
            Entry.MobileClockUsername = StaffObject.Items(x).MobileClockUsername
            Entry.MobileNo = StaffObject.Items(x).MobileNo
            Entry.Password = StaffObject.Items(x).Password
            Entry.RateLastTS = StaffObject.Items(x).RateLastTS
            Entry.EmailLastTS = StaffObject.Items(x).EmailLastTS

            Entry.ShiftTemplate = New List(Of WelroDex.clStaffExt.clShiftTemplate)

            ' Each source template becomes one clShiftTemplate carrying its Week number, and each
            ' of its days becomes one clDay whose DayIndex is the day's position, so the first
            ' source day always gets index 0.
            For t As Integer = 0 To StaffObject.Items(x).SiteInfo(SiteName).ShiftTemplates.Count - 1
                Dim st As WelroDex.clStaffExt.clShiftTemplate = New WelroDex.clStaffExt.clShiftTemplate
                st.TemplateWeekNumber = StaffObject.Items(x).SiteInfo(SiteName).ShiftTemplates(t).Week
                st.Days = New List(Of WelroDex.clStaffExt.clDay)

                For d As Integer = 0 To StaffObject.Items(x).SiteInfo(SiteName).ShiftTemplates(t).Days.Count() - 1
                    Dim day As WelroDex.clStaffExt.clDay = New WelroDex.clStaffExt.clDay
                    day.DayIndex = d
                    For n As Integer = 0 To StaffObject.Items(x).SiteInfo(SiteName).ShiftTemplates(t).Days(d).Splits.Count - 1
                        Dim stSplit As WelroDex.clStaffExt.clSplit = New WelroDex.clStaffExt.clSplit
                        stSplit.Department = StaffObject.Items(x).SiteInfo(SiteName).ShiftTemplates(t).Days(d).Splits(n).Department
                        stSplit.Role = StaffObject.Items(x).SiteInfo(SiteName).ShiftTemplates(t).Days(d).Splits(n).Role
                        ' Start and end times are built through the clTime constructor from hour
                        ' and minute; the +1440 step that ToShiftTemplateExt applies to overnight
                        ' splits has no counterpart here, so both paths must be kept in mind when
                        ' times are compared.
                        stSplit.Span.StartTime = New WelroDex.clTime(StaffObject.Items(x).SiteInfo(SiteName).ShiftTemplates(t).Days(d).Splits(n).Span.StartTime.Hour, StaffObject.Items(x).SiteInfo(SiteName).ShiftTemplates(t).Days(d).Splits(n).Span.StartTime.Minute)
                        stSplit.Span.EndTime = New WelroDex.clTime(StaffObject.Items(x).SiteInfo(SiteName).ShiftTemplates(t).Days(d).Splits(n).Span.EndTime.Hour, StaffObject.Items(x).SiteInfo(SiteName).ShiftTemplates(t).Days(d).Splits(n).Span.EndTime.Minute)
                        day.Splits.Add(stSplit)
                    Next
                    st.Days.Add(day)
                Next
                Entry.ShiftTemplate.Add(st)
            Next

            ' The template start date is copied as stored for the site; it is read once per staff
            ' item after all templates are converted.
            Entry.ShiftTemplateStartDate = StaffObject.Items(x).SiteInfo(SiteName).ShiftTemplateStartDate

            retData.Items.Add(Entry)
        Next

        Return retData

    End Function

    ''' <summary>
    ''' Returns a new list of the staff member's department names for the site. When none are found,
    ''' either because the code is unknown or the set is empty, a fallback may apply. If departments
    ''' are in use and at least one is defined, the first GarviDex department becomes the only entry.
    ''' </summary>
    Public Function GetStaffDepartments(ByVal SiteName As String, ByVal StaffCode As String) As List(Of String)
        Dim retData As List(Of String) = New List(Of String)

        ' The scan stops at the first entry whose Code matches; with duplicate codes, that first
        ' entry's departments are used even when empty, and only then does the fallback below
        ' apply.
        For x As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(x).Code = StaffCode Then
                For y As Integer = 0 To StaffAPI.Items(x).SiteInfo(SiteName).Departments.Count - 1
                    retData.Add(StaffAPI.Items(x).SiteInfo(SiteName).Departments(y))
                Next
                Exit For
            End If
        Next

        ' Worked case: the staff member has no departments, DepartmentOption is not
        ' NO_DEPARTMENTS, and GarviDex.Departments holds A then B, so the result is a one-item
        ' list holding A. With NO_DEPARTMENTS set, the same staff member gets an empty list.
        If retData.Count = 0 AndAlso GarviDex.DepartmentOption <> modEnums.enmDeptOptions.NO_DEPARTMENTS AndAlso GarviDex.Departments.Count > 0 Then
            retData.Add(GarviDex.Departments(0).Name)
        End If

        Return retData
    End Function

    ''' <summary>
    ''' The fallback to the first GarviDex department here ignores DepartmentOption, unlike
    ''' GetStaffDepartments. A matching entry with no departments does not stop the loop, so a later
    ''' entry with the same code can still supply one. Returns "" when no department exists at all.
    ''' </summary>
    Public Function GetFirstDepartmentName(ByVal SiteName As String, ByVal StaffCode As String) As String

        For p As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(p).Code = StaffCode Then
                If StaffAPI.Items(p).SiteInfo(SiteName).Departments.Count > 0 Then
                    ' Only the first stored department name is returned, so staff in several
                    ' departments are reported by that one name.
                    Return StaffAPI.Items(p).SiteInfo(SiteName).Departments(0)
                End If
            End If
        Next

        ' This fallback runs both for unknown codes and for matching entries whose department set
        ' is empty.
        If GarviDex.Departments.Count > 0 Then
            Return GarviDex.Departments(0).Name
        End If

        Return ""

    End Function

    ''' <summary>
    ''' Staff with no departments for the site, and codes that match nothing, count as members of
    ''' the first GarviDex department only. When no departments are defined, they belong to none.
    ''' </summary>
    Public Function IsStaffInDepartment(ByVal SiteName As String, ByVal StaffCode As String, ByVal DeptName As String) As Boolean

        ' The first entry with a matching code decides the answer at once, unlike
        ' GetFirstDepartmentName, which keeps scanning past an entry with no departments.
        For x As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(x).Code = StaffCode Then
                If StaffAPI.Items(x).SiteInfo(SiteName).Departments.Count = 0 Then
                    If GarviDex.Departments.Count > 0 Then
                        ' Worked case: a staff member with no departments, GarviDex.Departments
                        ' starting with A; asking for A gives True and asking for B gives False.
                        Return DeptName = GarviDex.Departments(0).Name
                    Else
                        Return False
                    End If
                Else
                    ' With departments present, membership is a plain Contains test on the site's
                    ' list; the GarviDex fallback is never consulted in this branch.
                    Return StaffAPI.Items(x).SiteInfo(SiteName).Departments.Contains(DeptName)
                End If
            End If
        Next

        If GarviDex.Departments.Count > 0 Then
            Return DeptName = GarviDex.Departments(0).Name
        End If

        Return False

    End Function

    ''' <summary>
    ''' True when the staff member belongs to at least one name in DeptList. An empty DeptList gives
    ''' False for staff who have departments. Staff without departments are matched on the first
    ''' GarviDex department.
    ''' </summary>
    Public Function StaffMatchesDepartments(ByVal SiteName As String, ByVal StaffCode As String, ByVal DeptList As List(Of String)) As Boolean

        For x As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(x).Code = StaffCode Then
                If StaffAPI.Items(x).SiteInfo(SiteName).Departments.Count = 0 Then
                    If GarviDex.Departments.Count > 0 Then
                        ' For a matched staff member with no departments, DeptList is checked
                        ' against the first GarviDex department, whereas an unmatched code,
                        ' further down, is checked against Depts instead.
                        Return DeptList.Contains(GarviDex.Departments(0).Name)
                    End If
                    Return False
                End If

                ' Stops at the first shared name. Worked case: staff departments A and C, DeptList
                ' B then C; d=0 finds nothing, d=1 finds C, so the result is True.
                Dim found As Boolean = False
                For d As Integer = 0 To DeptList.Count - 1
                    If StaffAPI.Items(x).SiteInfo(SiteName).Departments.Contains(DeptList(d)) Then
                        found = True
                        Exit For
                    End If
                Next
                Return found
            End If
        Next

        ' An unmatched code falls back to the first entry of Depts, not GarviDex.Departments.
        ' Results therefore agree with IsStaffInDepartment only when both lists start with the
        ' same department.
        If Depts.Items.Count > 0 Then
            Return DeptList.Contains(Depts.Items(0).Name)
        Else
            Return False
        End If

    End Function


    ''' <summary>
    ''' UserName is used as the SiteInfo key, the role SiteName plays in the other helpers. Only the
    ''' first matching entry is read; an unknown code returns "".
    ''' </summary>
    Public Function GetStaffDisplayName(ByVal UserName As String, ByVal StaffCode As String) As String
        Dim retData As String = ""

        For p As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(p).Code = StaffCode Then
                retData = StaffAPI.Items(p).SiteInfo(UserName).DispName
                Exit For
            End If
        Next

        Return retData

    End Function

    ''' <summary>
    ''' Changes the display name for one site only; an unknown code leaves everything unchanged and
    ''' raises no error.
    ''' </summary>
    Public Sub SetStaffDisplayName(ByVal SiteName As String, ByVal StaffCode As String, ByVal Disp As String)
        For p As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(p).Code = StaffCode Then
                StaffAPI.Items(p).SiteInfo(SiteName).DispName = Disp
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' The checks run in a fixed order and the first that applies decides. With exFinancials True,
    ''' the result is just the site's ExcludeFromBudget flag. Otherwise an excluded entry gives
    ''' True; then exHideOnClockList gives False; then a user allowed SEE_ADMIN_FINANCIALS gets
    ''' False; then either hide-from-non-admin flag gives True. Worked case: not excluded,
    ''' exHideOnClockList False, no permission, CentralOverrides flag set, so the result is True. An
    ''' unknown code gives False.
    ''' </summary>
    Public Function CanViewStaffEntry(SiteName As String, e As clStaff.Entry, Optional exFinancials As Boolean = False, Optional exHideOnClockList As Boolean = False) As Boolean

        For x As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(x).Code = e.Code Then

                If exFinancials = True Then
                    Return StaffAPI.Items(x).SiteInfo(SiteName).ExcludeFromBudget
                ElseIf StaffAPI.Items(x).SiteInfo(SiteName).ExcludeFromBudget Then
                    Return True
                ElseIf exHideOnClockList = True Then
                    Return False
                ElseIf _comodFiles.Access.Allowed(enumUserPerm.SEE_ADMIN_FINANCIALS) Then
                    Return False
                ElseIf StaffAPI.Items(x).CentralOverrides.HideFromNonAdminUsers Then
                    Return True
                ElseIf StaffAPI.Items(x).HideFromNonAdminUsers = True Then
                    Return True
                Else
                    Return False
                End If

            End If
        Next

        Return False

    End Function

    ''' <summary>
    ''' Writes only ExcludeFromBudget for the first matching entry at that site. Because the last
    ''' argument defaults to False, calling this without it clears the flag.
    ''' </summary>
    Public Sub SetExcludeFromBudget(SiteName As String, e As clStaff.Entry, Optional exFinancials As Boolean = False, Optional exHideOnClockList As Boolean = False, Optional ExcludeFromBudget As Boolean = False)

        For x As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(x).Code = e.Code Then
                StaffAPI.Items(x).SiteInfo(SiteName).ExcludeFromBudget = ExcludeFromBudget
                Exit Sub
            End If
        Next

    End Sub

    ''' <summary>
    ''' Follows the same order as CanViewStaffEntry but takes an ObsaTo.Core.StaffListItem, has no
    ''' clock-list step, and reads only the item's own HideFromNonAdminUsers, not CentralOverrides.
    ''' Worked case: exFinancials False, not excluded, user lacks SEE_ADMIN_FINANCIALS, item hidden,
    ''' so the result is True.
    ''' </summary>
    Public Function IsExcludedFromBudget(ByVal SiteName As String, ByVal e As ObsaTo.Core.StaffListItem, Optional ByVal exFinancials As Boolean = False) As Boolean

        For x As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(x).Code = e.Code Then

                If exFinancials = True Then
                    Return StaffAPI.Items(x).SiteInfo(SiteName).ExcludeFromBudget
                ElseIf StaffAPI.Items(x).SiteInfo(SiteName).ExcludeFromBudget Then
                    Return True
                ElseIf _comodFiles.Access.Allowed(enumUserPerm.SEE_ADMIN_FINANCIALS) Then
                    Return False
                ElseIf StaffAPI.Items(x).HideFromNonAdminUsers Then
                    Return True
                Else
                    Return False
                End If

            End If
        Next

        Return False

    End Function

    ''' <summary>
    ''' Same write as SetExcludeFromBudget but keyed from a StaffListItem; omitting
    ''' ExcludeFromBudget stores False.
    ''' </summary>
    Public Sub SetExcludeFromBudgetForItem(ByVal SiteName As String, ByVal e As ObsaTo.Core.StaffListItem, Optional ByVal exFinancials As Boolean = False, Optional ExcludeFromBudget As Boolean = False)

        For x As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(x).Code = e.Code Then
                StaffAPI.Items(x).SiteInfo(SiteName).ExcludeFromBudget = ExcludeFromBudget
                Exit Sub
            End If
        Next

    End Sub

    ''' <summary>
    ''' Reads only the item-level flag; CentralOverrides.HideFromNonAdminUsers is not considered
    ''' here, so this can return False where CanViewStaffEntry returns True.
    ''' </summary>
    Public Function IsHiddenFromNonAdmins(ByVal e As clStaff.Entry) As Boolean

        For x As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(x).Code = e.Code Then
                Return StaffAPI.Items(x).HideFromNonAdminUsers
            End If
        Next

        Return False

    End Function

    ''' <summary>
    ''' The flag lives on the staff item, not under SiteInfo, so setting it affects every site at
    ''' once.
    ''' </summary>
    Public Sub SetHiddenFromNonAdmins(ByVal e As clStaff.Entry, ByVal HideFromNonAdminUsers As Boolean)

        For x As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(x).Code = e.Code Then
                StaffAPI.Items(x).HideFromNonAdminUsers = HideFromNonAdminUsers
                Exit Sub
            End If
        Next

    End Sub

    ''' <summary>
    ''' Per-site flag: the same staff member can be hidden on one site's printed roster and shown on
    ''' another's. Unknown codes read as not hidden.
    ''' </summary>
    Public Function IsHiddenOnPrintedRoster(ByVal SiteName As String, ByVal StaffCode As String) As Boolean

        For x As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(x).Code = StaffCode Then
                Return StaffAPI.Items(x).SiteInfo(SiteName).HideOnPrintedRoster
            End If
        Next

        Return False

    End Function

    Public Sub SetHiddenOnPrintedRoster(ByVal SiteName As String, ByVal StaffCode As String, ByVal Hide As Boolean)

        For x As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(x).Code = StaffCode Then
                StaffAPI.Items(x).SiteInfo(SiteName).HideOnPrintedRoster = Hide
                Exit Sub
            End If
        Next

    End Sub

    ''' <summary>
    ''' Replaces the site's whole department set for the first matching code; an unknown code is
    ''' ignored.
    ''' </summary>
    Public Sub SetStaffDepartments(ByVal SiteName As String, ByVal StaffCode As String, ByVal DepartmentList As List(Of String))
        'clear all
        'add all

        For x As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(x).Code = StaffCode Then
                ' A fresh collection replaces the old one, so departments missing from
                ' DepartmentList are dropped. An empty list leaves the staff member with none,
                ' which the department lookups above then map to the first GarviDex department.
                StaffAPI.Items(x).SiteInfo(SiteName).Departments = New APIUnorderedUniqueList(Of String)

                ' Names are added in DepartmentList order, so the first one becomes the name
                ' GetFirstDepartmentName reports.
                For dep As Integer = 0 To DepartmentList.Count - 1
                    StaffAPI.Items(x).SiteInfo(SiteName).Departments.Add(DepartmentList(dep))
                Next
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' The Contains check keeps a name from being added twice when it is already present; an
    ''' unknown code does nothing.
    ''' </summary>
    Public Sub AddStaffDepartment(ByVal SiteName As String, ByVal StaffCode As String, ByVal DeptName As String)

        For x As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(x).Code = StaffCode Then
                If Not StaffAPI.Items(x).SiteInfo(SiteName).Departments.Contains(DeptName) Then
                    StaffAPI.Items(x).SiteInfo(SiteName).Departments.Add(DeptName)
                End If
                Exit Sub
            End If
        Next

    End Sub

    ''' <summary>
    ''' Removes every occurrence of DeptName at the site. Walking backwards keeps RemoveAt from
    ''' shifting entries not yet visited. Worked case: A, B, A with DeptName A; y=2 removes A giving
    ''' A, B; y=1 keeps B; y=0 removes A, leaving B.
    ''' </summary>
    Public Sub RemoveStaffDepartment(ByVal SiteName As String, ByVal StaffCode As String, ByVal DeptName As String)

        For x As Integer = 0 To StaffAPI.Items.Count - 1

            If StaffAPI.Items(x).Code = StaffCode Then
                For y As Integer = StaffAPI.Items(x).SiteInfo(SiteName).Departments.Count - 1 To 0 Step -1
                    If StaffAPI.Items(x).SiteInfo(SiteName).Departments(y) = DeptName Then
                        StaffAPI.Items(x).SiteInfo(SiteName).Departments.RemoveAt(y)
                    End If
                Next
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Email is stored on the staff item, not per site, so no SiteName is needed; an unknown code
    ''' gives "".
    ''' </summary>
    Public Function GetStaffEmailByCode(ByVal StaffCode As String) As String
        For x As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(x).Code = StaffCode Then
                Return StaffAPI.Items(x).Email
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Same lookup as GetStaffEmailByCode, keyed by the entry's Code.
    ''' </summary>
    Public Function GetEntryEmail(ByVal Staff As clStaff.Entry) As String
        For x As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(x).Code = Staff.Code Then
                Return StaffAPI.Items(x).Email
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Overwrites the item-level email for the first matching entry; every site sees the new
    ''' address.
    ''' </summary>
    Public Sub SetStaffEmail(ByVal Staff As clStaff.Entry, ByVal NewVal As String)

        For x As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(x).Code = Staff.Code Then
                StaffAPI.Items(x).Email = NewVal
                Exit Sub
            End If
        Next

    End Sub


    ''' <summary>
    ''' AlwaysShowOnEOD and HideOnEOD below are separate per-site fields; nothing in this module
    ''' keeps them from both being True.
    ''' </summary>
    Public Function ShowsAlwaysOnEOD(ByVal SiteName As String, ByVal StaffCode As String) As Boolean

        For x As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(x).Code = StaffCode Then
                Return StaffAPI.Items(x).SiteInfo(SiteName).AlwaysShowOnEOD
            End If
        Next

        Return False

    End Function

    ''' <summary>
    ''' Writes the per-site flag for the first matching code only.
    ''' </summary>
    Public Sub SetAlwaysShowOnEOD(ByVal SiteName As String, ByVal StaffCode As String, ByVal AlwaysShowOnEOD As Boolean)

        For x As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(x).Code = StaffCode Then
                StaffAPI.Items(x).SiteInfo(SiteName).AlwaysShowOnEOD = AlwaysShowOnEOD
                Exit Sub
            End If
        Next

    End Sub

    ''' <summary>
    ''' Reads the per-site HideOnEOD flag; an unknown code reads as not hidden.
    ''' </summary>
    Public Function IsHiddenOnEod(ByVal SiteName As String, ByVal StaffCode As String) As Boolean

        For x As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(x).Code = StaffCode Then
                Return StaffAPI.Items(x).SiteInfo(SiteName).HideOnEOD
            End If
        Next

        Return False

    End Function

    ''' <summary>
    ''' Writes HideOnEOD for one site; AlwaysShowOnEOD is not changed alongside it.
    ''' </summary>
    Public Sub SetHiddenOnEod(ByVal SiteName As String, ByVal StaffCode As String, ByVal Hide As Boolean)

        For x As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(x).Code = StaffCode Then
                StaffAPI.Items(x).SiteInfo(SiteName).HideOnEOD = Hide
                Exit Sub
            End If
        Next

    End Sub


    ''' <summary>
    ''' Reports only whether a maximum is switched on; the limit itself is read by GetMaxHours.
    ''' </summary>
    Public Function HasMaxHours(ByVal e As clStaff.Entry) As Boolean

        For x As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(x).Code = e.Code Then
                Return StaffAPI.Items(x).MaxHours.Set
            End If
        Next

        Return False

    End Function

    ''' <summary>
    ''' Toggling the flag leaves MaxHours.Value unchanged, so switching it back on restores the
    ''' previous limit.
    ''' </summary>
    Public Sub SetHasMaxHours(ByVal e As clStaff.Entry, ByVal doLimitHours As Boolean)

        For x As Integer = 0 To StaffAPI.Items.Count - 1

            If StaffAPI.Items(x).Code = e.Code Then
                StaffAPI.Items(x).MaxHours.Set = doLimitHours
                Exit Sub
            End If

        Next

    End Sub

    ''' <summary>
    ''' Reports only MinHours.Set; an unknown code reads as no minimum.
    ''' </summary>
    Public Function HasMinHours(ByVal e As clStaff.Entry) As Boolean

        For x As Integer = 0 To StaffAPI.Items.Count - 1

            If StaffAPI.Items(x).Code = e.Code Then
                Return StaffAPI.Items(x).MinHours.Set
            End If

        Next

        Return False

    End Function

    ''' <summary>
    ''' Changes the flag alone; the stored minimum value stays as it was.
    ''' </summary>
    Public Sub SetHasMinHours(ByVal e As clStaff.Entry, ByVal doMinHours As Boolean)

        For x As Integer = 0 To StaffAPI.Items.Count - 1

            If StaffAPI.Items(x).Code = e.Code Then
                StaffAPI.Items(x).MinHours.Set = doMinHours
                Exit Sub
            End If

        Next

    End Sub

    ''' <summary>
    ''' An unknown code returns 0, the same as a stored limit of 0, so callers pair this with
    ''' HasMaxHours to tell the cases apart.
    ''' </summary>
    Public Function GetMaxHours(ByVal e As clStaff.Entry) As Single

        For x As Integer = 0 To StaffAPI.Items.Count - 1

            If StaffAPI.Items(x).Code = e.Code Then
                Return StaffAPI.Items(x).MaxHours.Value
            End If

        Next

        Return 0

    End Function

    ''' <summary>
    ''' Setting the value does not switch the limit on; SetHasMaxHours must be called for that.
    ''' </summary>
    Public Sub SetMaxHours(ByVal e As clStaff.Entry, ByVal LimitHoursValue As Single)

        For x As Integer = 0 To StaffAPI.Items.Count - 1

            If StaffAPI.Items(x).Code = e.Code Then
                StaffAPI.Items(x).MaxHours.Value = LimitHoursValue
                Exit Sub
            End If

        Next

    End Sub

    ''' <summary>
    ''' As with GetMaxHours, 0 is returned both for an unknown code and for a stored zero.
    ''' </summary>
    Public Function GetMinHours(ByVal e As clStaff.Entry) As Single

        For x As Integer = 0 To StaffAPI.Items.Count - 1

            If StaffAPI.Items(x).Code = e.Code Then
                Return StaffAPI.Items(x).MinHours.Value
            End If

        Next

        Return 0

    End Function

    ''' <summary>
    ''' Stores the minimum without changing MinHours.Set.
    ''' </summary>
    Public Sub SetMinHours(ByVal e As clStaff.Entry, ByVal MinHoursValue As Single)

        For x As Integer = 0 To StaffAPI.Items.Count - 1

            If StaffAPI.Items(x).Code = e.Code Then
                StaffAPI.Items(x).MinHours.Value = MinHoursValue
                Exit Sub
            End If

        Next

    End Sub

    ''' <summary>
    ''' Per-site flag read from SiteInfo(SiteName); an unknown code reads as shown.
    ''' </summary>
    Public Function IsHiddenOnClockList(ByVal SiteName As String, ByVal e As clStaff.Entry) As Boolean

        For x As Integer = 0 To StaffAPI.Items.Count - 1

            If StaffAPI.Items(x).Code = e.Code Then
                Return StaffAPI.Items(x).SiteInfo(SiteName).HideOnClockList
            End If
        Next

        Return False

    End Function

    ''' <summary>
    ''' Writes HideOnClockList for that site only; other sites keep their own setting.
    ''' </summary>
    Public Sub SetHiddenOnClockList(ByVal SiteName As String, ByVal e As clStaff.Entry, ByVal Hide As Boolean)

        For x As Integer = 0 To StaffAPI.Items.Count - 1

            If StaffAPI.Items(x).Code = e.Code Then
                StaffAPI.Items(x).SiteInfo(SiteName).HideOnClockList = Hide
                Exit Sub
            End If
        Next

    End Sub

    ''' <summary>
    ''' ClockWithPassword is item-level, so it applies on every site.
    ''' </summary>
    Public Function UsesClockWithPassword(ByVal StaffCode As String) As Boolean

        For x As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(x).Code = StaffCode Then
                Return StaffAPI.Items(x).ClockWithPassword
            End If
        Next

        Return False

    End Function

    ''' <summary>
    ''' Updates the first matching entry only; unknown codes are ignored.
    ''' </summary>
    Public Sub SetClockWithPassword(ByVal StaffCode As String, ByVal ClockWithPassword As Boolean)

        For x As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(x).Code = StaffCode Then
                StaffAPI.Items(x).ClockWithPassword = ClockWithPassword
                Exit Sub
            End If
        Next

    End Sub

    ''' <summary>
    ''' Item-level flag; an unknown code reads as not allowed.
    ''' </summary>
    Public Function AllowsMobileClock(ByVal StaffCode As String) As Boolean

        For x As Integer = 0 To StaffAPI.Items.Count - 1

            If StaffAPI.Items(x).Code = StaffCode Then
                Return StaffAPI.Items(x).AllowMobileClock
            End If

        Next

        Return False

    End Function

    ''' <summary>
    ''' Writes AllowMobileClock for the first matching code; the mobile clock username and password
    ''' are set separately.
    ''' </summary>
    Public Sub SetAllowMobileClock(ByVal StaffCode As String, ByVal AllowMobileClock As Boolean)

        For x As Integer = 0 To StaffAPI.Items.Count - 1

            If StaffAPI.Items(x).Code = StaffCode Then
                StaffAPI.Items(x).AllowMobileClock = AllowMobileClock
                Exit Sub
            End If
        Next

    End Sub


    ''' <summary>
    ''' Calls GetShiftTemplatesForStaff with modSession.Username as its first argument, used there
    ''' as the SiteInfo key, and SiteName as its second, used there as the staff code to match. Each
    ''' returned template is converted through ToShiftTemplateExt.
    ''' </summary>
    Public Function GetStaffShiftTemplates(ByVal SiteName As String) As List(Of clStaffExt.clShiftTemplate)
        Dim retData As List(Of clStaffExt.clShiftTemplate) = New List(Of clStaffExt.clShiftTemplate)

        Dim tList As List(Of ShiftTemplate) = GetShiftTemplatesForStaff(modSession.Username, SiteName)
        ' The Nothing check covers a stored ShiftTemplates value that is Nothing; an unmatched
        ' code already comes back as an empty list.
        If tList IsNot Nothing Then
            For x As Integer = 0 To tList.Count - 1
                retData.Add(ToShiftTemplateExt(tList(x)))
            Next
        End If

        Return retData

    End Function

    Public Sub SaveShiftTemplates(ByVal SiteName As String, ByVal value As List(Of WelroDex.clStaffExt.clShiftTemplate))
        ' Every call throws, whatever arguments are passed, so no template is ever saved through
        ' this method.
        Throw New Exception("Use HKHwwtwJRb for saving")
    End Sub

    ''' <summary>
    ''' Produces a new clShiftTemplate whose days and splits mirror the source, with DayIndex set to
    ''' each day's position and a fresh clPeriod per split.
    ''' </summary>
    Public Function ToShiftTemplateExt(ByVal ShiftTemplate As ObsaTo.Core.ShiftTemplate) As WelroDex.clStaffExt.clShiftTemplate
        Dim retData As WelroDex.clStaffExt.clShiftTemplate = New WelroDex.clStaffExt.clShiftTemplate
        Dim t As ObsaTo.Core.ShiftTemplate = ShiftTemplate

        retData.TemplateWeekNumber = t.Week

        For d As Integer = 0 To t.Days.Count() - 1
            Dim day As WelroDex.clStaffExt.clDay = New WelroDex.clStaffExt.clDay
            ' The day is added before its splits are filled; the list holds the same object, so
            ' the splits added below still appear in retData.
            retData.Days.Add(day)

            day.Splits = New List(Of WelroDex.clStaffExt.clSplit)
            day.DayIndex = d

            For n As Integer = 0 To t.Days(d).Splits.Count - 1

                Dim s As WelroDex.clStaffExt.clSplit = New WelroDex.clStaffExt.clSplit

                s.Department = t.Days(d).Splits(n).Department
                s.Role = t.Days(d).Splits(n).Role

                ' Each split gets its own period and two new clTime objects, so no two splits
                ' share time instances.
                Dim span As WelroDex.clPeriod = New WelroDex.clPeriod(New WelroDex.clTime(), New WelroDex.clTime())

                span.StartTime.Hour = t.Days(d).Splits(n).Span.StartTime.Hour
                span.StartTime.Minute = t.Days(d).Splits(n).Span.StartTime.Minute
                ' Minutes since midnight is hour times 60 plus minute; for 09:30 that gives
                ' 9*60+30 = 570.
                span.StartTime.MinutesSinceMidnight = (span.StartTime.Hour * 60) + span.StartTime.Minute

                span.EndTime.Hour = t.Days(d).Splits(n).Span.EndTime.Hour
                span.EndTime.Minute = t.Days(d).Splits(n).Span.EndTime.Minute
                span.EndTime.MinutesSinceMidnight = (span.EndTime.Hour * 60) + span.EndTime.Minute

                ' A start hour later than the end hour marks a split that ends the next day, so
                ' 1440 minutes are added to the end. Worked case: 22:00 to 06:00 gives start 1320
                ' and end 360+1440 = 1800. Hour and Minute keep their original values; only
                ' MinutesSinceMidnight moves.
                If t.Days(d).Splits(n).Span.StartTime.Hour > t.Days(d).Splits(n).Span.EndTime.Hour Then
                    span.EndTime.MinutesSinceMidnight += 1440
                End If

                s.Span = span

                day.Splits.Add(s)
            Next
        Next

        Return retData

    End Function

    ''' <summary>
    ''' Uses the same argument order as GetStaffShiftTemplates and then totals splits over days 0 to
    ''' 6 of each template. A template with fewer than seven days throws at the missing index, and
    ''' days past the seventh are not counted, unlike CountSplitsForCode, which uses Days.Count.
    ''' </summary>
    Public Function CountShiftSplits(ByVal SiteName As String) As Integer

        Dim retData As Integer = 0
        Dim LoopData As List(Of ShiftTemplate) = GetShiftTemplatesForStaff(modSession.Username, SiteName)

        For w As Integer = 0 To LoopData.Count - 1
            For d As Integer = 0 To 6
                retData += LoopData(w).Days(d).Splits.Count
            Next
        Next

        Return retData

    End Function

    ''' <summary>
    ''' Returns the ShiftTemplates value stored under SiteInfo(UserName) for the first matching
    ''' code, and a new empty list when the code is unknown.
    ''' </summary>
    Public Function GetShiftTemplatesForStaff(ByVal UserName As String, ByVal StaffCode As String) As List(Of ShiftTemplate)

        For x As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(x).Code = StaffCode Then
                Return StaffAPI.Items(x).SiteInfo(UserName).ShiftTemplates
            End If
        Next

        Return New List(Of ShiftTemplate)

    End Function

    ''' <summary>
    ''' Stores the given list object for that site; the first matching entry is the only one
    ''' updated.
    ''' </summary>
    Public Sub SetShiftTemplates(ByVal UserName As String, ByVal StaffCode As String, ByVal ShiftTemplates As List(Of ShiftTemplate))

        For x As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(x).Code = StaffCode Then
                StaffAPI.Items(x).SiteInfo(UserName).ShiftTemplates = ShiftTemplates
                Exit Sub
            End If
        Next

    End Sub

    ''' <summary>
    ''' Adds up the splits of every day of every template at the site for the first matching code.
    ''' Worked case: two templates of seven days, each with one split on five of its days, gives 2*5
    ''' = 10. An unknown code gives 0.
    ''' </summary>
    Public Function CountSplitsForCode(ByVal SiteName As String, ByVal StaffCode As String) As Integer

        Dim Total As Integer = 0
        Dim MaxST As Integer = StaffAPI.Items.Count - 1

        For st As Integer = 0 To MaxST

            If StaffAPI.Items(st).Code = StaffCode Then

                For t As Integer = 0 To StaffAPI.Items(st).SiteInfo(SiteName).ShiftTemplates.Count - 1
                    For d As Integer = 0 To StaffAPI.Items(st).SiteInfo(SiteName).ShiftTemplates(t).Days.Count() - 1
                        Total += StaffAPI.Items(st).SiteInfo(SiteName).ShiftTemplates(t).Days(d).Splits.Count
                    Next
                Next
                Return Total
            End If
        Next

        Return Total

    End Function


    ''' <summary>
    ''' An unknown code returns Now, so the fallback changes from call to call and never equals a
    ''' stored date by design.
    ''' </summary>
    Public Function GetShiftTemplateStartDate(ByVal SiteName As String, ByVal StaffCode As String) As DateTime

        For x As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(x).Code = StaffCode Then
                Return StaffAPI.Items(x).SiteInfo(SiteName).ShiftTemplateStartDate
            End If
        Next

        Return Now

    End Function

    Public Sub SetShiftTemplateStartDate(ByVal SiteName As String, ByVal StaffCode As String, ByVal value As DateTime)

        For x As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(x).Code = StaffCode Then
                StaffAPI.Items(x).SiteInfo(SiteName).ShiftTemplateStartDate = value
                Exit Sub
            End If
        Next

    End Sub

    ''' <summary>
    ''' The only helper here that tolerates StaffAPI being Nothing; in that case, as with an unknown
    ''' code, a new empty dictionary is returned.
    ''' </summary>
    Public Function GetQualifications(ByVal SiteName As String, ByVal StaffCode As String) As APIDictionaryList(Of String, Qualification)

        If StaffAPI IsNot Nothing Then
            For x As Integer = 0 To StaffAPI.Items.Count - 1
                If StaffAPI.Items(x).Code = StaffCode Then
                    Return StaffAPI.Items(x).SiteInfo(SiteName).Qualifications
                End If
            Next
        End If

        Return New APIDictionaryList(Of String, Qualification)

    End Function


    ''' <summary>
    ''' Replaces the whole qualification dictionary for that site with the given object.
    ''' </summary>
    Public Sub SetQualifications(ByVal SiteName As String, ByVal StaffCode As String, ByVal value As APIDictionaryList(Of String, Qualification))

        For x As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(x).Code = StaffCode Then
                StaffAPI.Items(x).SiteInfo(SiteName).Qualifications = value
                Exit Sub
            End If
        Next

    End Sub

    ''' <summary>
    ''' Holding the qualification code as a key is enough for True; the Attained and Expiry dates
    ''' are not consulted.
    ''' </summary>
    Public Function InQualification(ByVal SiteName As String, ByVal StaffCode As String, ByVal QualificationCode As String) As Boolean

        For y As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(y).Code = StaffCode Then
                Return StaffAPI.Items(y).SiteInfo(SiteName).Qualifications.ContainsKey(QualificationCode)
            End If
        Next

        Return False

    End Function


    ''' <summary>
    ''' Item-level value shared by all sites; an unknown code gives "".
    ''' </summary>
    Public Function GetMobileClockUsername(ByVal StaffCode As String) As String

        For x As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(x).Code = StaffCode Then
                Return StaffAPI.Items(x).MobileClockUsername
            End If
        Next

        Return ""

    End Function

    ''' <summary>
    ''' Writes the username for the first matching entry; the password is set separately by
    ''' SetMobileClockPassword.
    ''' </summary>
    Public Sub SetMobileClockUsername(ByVal StaffCode As String, ByVal NewVal As String)

        For x As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(x).Code = StaffCode Then
                StaffAPI.Items(x).MobileClockUsername = NewVal
                Exit Sub
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns the stored mobile clock password as held on the item, or "" for an unknown code.
    ''' </summary>
    Public Function GetMobileClockPassword(ByVal StaffCode As String) As String

        For x As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(x).Code = StaffCode Then
                Return StaffAPI.Items(x).MobileClockPassword
            End If
        Next

        Return ""

    End Function

    ''' <summary>
    ''' Writes MobileClockPassword for the first matching code only.
    ''' </summary>
    Public Sub SetMobileClockPassword(ByVal StaffCode As String, ByVal NewVal As String)

        For x As Integer = 0 To StaffAPI.Items.Count - 1

            If StaffAPI.Items(x).Code = StaffCode Then
                StaffAPI.Items(x).MobileClockPassword = NewVal
                Exit Sub
            End If

        Next

    End Sub

    ''' <summary>
    ''' Mobile number is item-level and looked up by the entry's Code; an unknown code returns "".
    ''' </summary>
    Public Function GetMobileNo(ByVal e As clStaff.Entry) As String

        For x As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(x).Code = e.Code Then
                Return StaffAPI.Items(x).MobileNo
            End If
        Next

        Return ""

    End Function

    ''' <summary>
    ''' Overwrites MobileNo for the first matching entry, which FindStaffCodeByMobile then matches
    ''' against.
    ''' </summary>
    Public Sub SetMobileNo(ByVal e As clStaff.Entry, ByVal NewVal As String)

        For x As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(x).Code = e.Code Then
                StaffAPI.Items(x).MobileNo = NewVal
                Exit Sub
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns True both for a staff member with an empty department set and for a code that
    ''' matches nothing, so True alone does not show the staff member exists.
    ''' </summary>
    Public Function HasNoDepartments(ByVal SiteName As String, ByVal StaffCode As String) As Boolean
        'true if there are no departments for user

        For i As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(i).Code = StaffCode Then
                If StaffAPI.Items(i).SiteInfo(SiteName).Departments.Count = 0 Then
                    Return True
                Else
                    Return False
                End If
            End If
        Next

        Return True

    End Function

    ''' <summary>
    ''' Compares MobileNo rather than Code and returns the first entry's code whose number equals
    ''' the argument; "" when none does.
    ''' </summary>
    Public Function FindStaffCodeByMobile(ByVal Staff As clStaff, ByVal MobileNo As String) As String

        For x As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(x).MobileNo = MobileNo Then
                Return StaffAPI.Items(x).Code
            End If
        Next

        Return ""

    End Function

    ''' <summary>
    ''' Returns the stored Password value for the first matching code, or "" when none matches.
    ''' </summary>
    Public Function GetStaffPassword(ByVal StaffCode As String) As String

        For x As Integer = 0 To StaffAPI.Items.Count - 1

            If StaffAPI.Items(x).Code = StaffCode Then
                Return StaffAPI.Items(x).Password
            End If

        Next

        Return ""

    End Function

    ''' <summary>
    ''' Overwrites the item-level password for the first matching entry.
    ''' </summary>
    Public Sub SetStaffPassword(ByVal StaffCode As String, ByVal newVal As String)

        For x As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(x).Code = StaffCode Then
                StaffAPI.Items(x).Password = newVal
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reads the clock setting straight from _comodFiles.UserSettings; no staff entry is involved.
    ''' </summary>
    Public Function UsesLocations() As Boolean
        Return _comodFiles.UserSettings.Clock.UseLocations
    End Function

    Public Function ShowsLocationAbbreviation() As Boolean
        Return _comodFiles.UserSettings.Clock.ShowLocAbbrev
    End Function

    ''' <summary>
    ''' An unknown code returns 0, the value SetKeyTagId also writes when it takes a tag away.
    ''' </summary>
    Public Function GetKeyTagId(ByVal StaffCode As String) As Long

        For x As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(x).Code = StaffCode Then
                Return StaffAPI.Items(x).KeyTagID
            End If
        Next

        Return 0

    End Function

    ''' <summary>
    ''' Walks every entry: each one with the matching code receives KeyTagID, and any other entry
    ''' holding the same tag is reset to 0, so a non-zero tag ends up on one staff member. Worked
    ''' case: A holds 55 and SetKeyTagId(B, 55) is called; B becomes 55 and A becomes 0.
    ''' </summary>
    Public Sub SetKeyTagId(ByVal StaffCode As String, ByVal KeyTagID As Long)
        For x As Integer = StaffAPI.Items.Count - 1 To 0 Step -1
            If StaffAPI.Items(x).Code = StaffCode Then
                StaffAPI.Items(x).KeyTagID = KeyTagID
            Else
                If StaffAPI.Items(x).KeyTagID = KeyTagID Then
                    StaffAPI.Items(x).KeyTagID = 0
                End If
            End If
        Next

    End Sub

    Public Function GetStaffCodeByScannerId(ByVal OldScannerID As Integer) As String

        For p As Integer = 0 To StaffAPI.Items.Count - 1
            ' The old scanner ID is used only when it is numeric and at least 1, so entries
            ' holding 0 or a negative value are never found this way.
            If IsNumeric(StaffAPI.Items(p).OldScannerID) Then
                If StaffAPI.Items(p).OldScannerID >= 1 Then
                    If StaffAPI.Items(p).OldScannerID = OldScannerID Then
                        Return StaffAPI.Items(p).Code
                    End If
                End If
            End If

            ' In the same pass, Mongo_Id is compared with the same number; for each entry the
            ' old-ID test runs first, and the first entry passing either test wins.
            If StaffAPI.Items(p).Mongo_Id = OldScannerID Then
                Return StaffAPI.Items(p).Code
            End If
        Next

        Return ""
    End Function

    ''' <summary>
    ''' The code is compared against GUID and the stored ScannerId is narrowed with CInt; -1 marks
    ''' no match.
    ''' </summary>
    Public Function GetScannerId(ByVal GUID As String, ByVal Staff As clStaff) As Integer

        For p As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(p).Code = GUID Then
                Return CInt(StaffAPI.Items(p).ScannerId)
            End If
        Next

        Return -1

    End Function

    ''' <summary>
    ''' Returns the first entry with the given tag. Passing 0 finds the first entry holding 0, the
    ''' value SetKeyTagId leaves on entries it clears.
    ''' </summary>
    Public Function GetStaffCodeByKeyTagId(ByVal KeyTagID As Long) As String

        For p As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(p).KeyTagID = KeyTagID Then
                Return StaffAPI.Items(p).Code
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' The timestamp is kept and returned as a string; an unknown code gives "".
    ''' </summary>
    Public Function GetEmailLastSent(ByVal StaffCode As String) As String

        For p As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(p).Code = StaffCode Then
                Return StaffAPI.Items(p).EmailLastTS
            End If
        Next

        Return ""

    End Function

    ''' <summary>
    ''' Writes EmailLastTS as given, without parsing or checking the string.
    ''' </summary>
    Public Sub SetEmailLastSent(ByVal StaffCode As String, ByVal TS As String)

        For p As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(p).Code = StaffCode Then
                StaffAPI.Items(p).EmailLastTS = TS
                Exit Sub
            End If
        Next

    End Sub

    ''' <summary>
    ''' RateLastTS is a Single; an unknown code gives 0.
    ''' </summary>
    Public Function GetRateLastChanged(ByVal StaffCode As String) As Single

        For p As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(p).Code = StaffCode Then
                Return StaffAPI.Items(p).RateLastTS
            End If
        Next

        Return 0
    End Function

    ''' <summary>
    ''' Stores the Single timestamp for the first matching code only.
    ''' </summary>
    Public Sub SetRateLastChanged(ByVal StaffCode As String, ByVal ts As Single)

        For p As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(p).Code = StaffCode Then
                StaffAPI.Items(p).RateLastTS = ts
                Exit Sub
            End If
        Next

    End Sub

    ''' <summary>
    ''' Builds a new List from the stored entries, so changing the returned list does not touch the
    ''' staff item.
    ''' </summary>
    Public Function GetNotAllowedList(ByVal StaffCode As String) As List(Of String)
        For p As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(p).Code = StaffCode Then
                Dim retData As List(Of String) = New List(Of String)
                For d As Integer = 0 To StaffAPI.Items(p).NotAllowed.Count - 1
                    retData.Add(StaffAPI.Items(p).NotAllowed.Item(d))
                Next
                Return retData
            End If
        Next

        Return New List(Of String)
    End Function

    ''' <summary>
    ''' A new collection replaces the stored one, dropping any entry not in NotAllowedList. The loop
    ''' has no exit, so every entry with a matching code gets its own new collection.
    ''' </summary>
    Public Sub SetNotAllowedList(ByVal StaffCode As String, ByVal NotAllowedList As List(Of String))

        For p As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(p).Code = StaffCode Then
                Dim newList As APIUnorderedUniqueList(Of String) = New APIUnorderedUniqueList(Of String)
                For d As Integer = 0 To NotAllowedList.Count - 1
                    newList.Add(NotAllowedList.Item(d))
                Next
                StaffAPI.Items(p).NotAllowed = newList
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns whatever the LocAbbrevs lookup in the clock settings gives for RAbbrev; no staff
    ''' entry is read.
    ''' </summary>
    Public Function GetLocationAbbreviation(ByVal RAbbrev As String) As String

        Return _comodFiles.UserSettings.Clock.LocAbbrevs(RAbbrev)

    End Function

    ''' <summary>
    ''' Copies the site's location names into a new list; an unknown code gives an empty list.
    ''' </summary>
    Public Function GetLocationNames(ByVal SiteName As String, ByVal StaffCode As String) As List(Of String)

        For x As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(x).Code = StaffCode Then
                Dim retData As List(Of String) = New List(Of String)

                For y As Integer = 0 To StaffAPI.Items(x).SiteInfo(SiteName).LocNames.Count - 1
                    retData.Add(StaffAPI.Items(x).SiteInfo(SiteName).LocNames(y))
                Next

                Return retData
            End If
        Next

        Return New List(Of String)

    End Function

    ''' <summary>
    ''' Reads NoInterSiteClocks from the clock settings each time, so a settings change shows on the
    ''' next call.
    ''' </summary>
    Public Function BlocksInterSiteClocks() As Boolean
        Return _comodFiles.UserSettings.Clock.NoInterSiteClocks
    End Function

    ''' <summary>
    ''' StartDate keeps a Set flag apart from its Value; this reports the flag only.
    ''' </summary>
    Public Function HasStartDate(ByVal StaffCode As String) As Boolean

        For x As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(x).Code = StaffCode Then
                Return StaffAPI.Items(x).StartDate.Set
            End If
        Next

        Return False

    End Function

    ''' <summary>
    ''' Changing the flag leaves StartDate.Value as it was.
    ''' </summary>
    Public Sub SetHasStartDate(ByVal StaffCode As String, ByVal Set_Renamed As Boolean)

        For x As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(x).Code = StaffCode Then
                StaffAPI.Items(x).StartDate.Set = Set_Renamed
                Exit Sub
            End If
        Next

    End Sub

    ''' <summary>
    ''' An unknown code returns New DateTime, which is DateTime.MinValue, midnight on 1 January of
    ''' year 1.
    ''' </summary>
    Public Function GetStartDate(ByVal StaffCode As String) As Date

        For x As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(x).Code = StaffCode Then
                Return StaffAPI.Items(x).StartDate.Value
            End If
        Next

        Return New DateTime

    End Function

    ''' <summary>
    ''' Storing a value does not set StartDate.Set; SetHasStartDate controls that.
    ''' </summary>
    Public Sub SetStartDate(ByVal StaffCode As String, ByVal Value_Renamed As Date)

        For x As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(x).Code = StaffCode Then
                StaffAPI.Items(x).StartDate.Value = Value_Renamed
                Exit Sub
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns LengthofWorkDayForLeave as a Single, or 0 when the code is unknown.
    ''' </summary>
    Public Function GetLeaveWorkDayLength(ByVal StaffCode As String) As Single

        For x As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(x).Code = StaffCode Then
                Return StaffAPI.Items(x).LengthofWorkDayForLeave
            End If
        Next

        Return 0

    End Function

    ''' <summary>
    ''' Writes the leave day length for the first matching entry.
    ''' </summary>
    Public Sub SetLeaveWorkDayLength(ByVal StaffCode As String, ByVal newVal As Single)

        For x As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(x).Code = StaffCode Then
                StaffAPI.Items(x).LengthofWorkDayForLeave = newVal
                Exit Sub
            End If
        Next

    End Sub

    ''' <summary>
    ''' Only the first stored contact is read. A staff member with no contacts, like an unknown
    ''' code, gets a new ContactInfo left at its default values.
    ''' </summary>
    Public Function GetContactInfo(ByVal SiteName As String, ByVal StaffCode As String) As clStaffExt.ContactInfo

        Dim retData As clStaffExt.ContactInfo = New clStaffExt.ContactInfo
        For p As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(p).Code = StaffCode Then

                If StaffAPI.Items(p).Contacts.Count > 0 Then
                    Dim _Contact As ObsaTo.Core.Contact = StaffAPI.Items(p).Contacts(0)

                    retData.ContactAddress = _Contact.Address
                    retData.ContactEmail = _Contact.Email
                    retData.ContactMobile = _Contact.Mobile
                    retData.Contactname = _Contact.Name
                    retData.ContactPhoneNumber = _Contact.Phone
                    retData.ContactRelation = _Contact.Relation
                End If

                Return retData

            End If
        Next

        Return retData
    End Function

    ''' <summary>
    ''' Reuses the first stored contact or creates one and appends it, then copies all six fields
    ''' across. The loop has no exit, so every entry with a matching code is updated.
    ''' </summary>
    Public Sub SetContactInfo(ByVal SiteName As String, ByVal StaffCode As String, ByVal ContactDetails As WelroDex.clStaffExt.ContactInfo)

        For p As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(p).Code = StaffCode Then

                Dim _Contact As ObsaTo.Core.Contact

                If StaffAPI.Items(p).Contacts.Count > 0 Then
                    _Contact = StaffAPI.Items(p).Contacts(0)
                Else
                    _Contact = New ObsaTo.Core.Contact
                    StaffAPI.Items(p).Contacts.Add(_Contact)
                End If

                _Contact.Address = ContactDetails.ContactAddress
                _Contact.Email = ContactDetails.ContactEmail
                _Contact.Mobile = ContactDetails.ContactMobile
                _Contact.Name = ContactDetails.Contactname
                _Contact.Phone = ContactDetails.ContactPhoneNumber
                _Contact.Relation = ContactDetails.ContactRelation

            End If
        Next

    End Sub

    ''' <summary>
    ''' MaxShiftsPerWeek has a Set flag and a Value; this reads the flag, False for an unknown code.
    ''' </summary>
    Public Function HasMaxShiftsPerWeek(ByVal StaffCode As String) As Boolean

        For p As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(p).Code = StaffCode Then
                Return StaffAPI.Items(p).MaxShiftsPerWeek.Set
            End If
        Next

        Return False

    End Function

    ''' <summary>
    ''' Changes only the flag; the stored weekly limit is kept.
    ''' </summary>
    Public Sub SetHasMaxShiftsPerWeek(ByVal StaffCode As String, ByVal Set_Renamed As Boolean)

        For p As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(p).Code = StaffCode Then
                StaffAPI.Items(p).MaxShiftsPerWeek.Set = Set_Renamed
                Exit Sub
            End If
        Next

    End Sub

    ''' <summary>
    ''' An unknown code returns 0, the same as a stored limit of 0, so HasMaxShiftsPerWeek is needed
    ''' to tell them apart.
    ''' </summary>
    Public Function GetMaxShiftsPerWeek(ByVal StaffCode As String) As Integer

        For p As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(p).Code = StaffCode Then
                Return StaffAPI.Items(p).MaxShiftsPerWeek.Value
            End If
        Next

        Return 0

    End Function

    ''' <summary>
    ''' Stores the weekly limit without switching the flag on.
    ''' </summary>
    Public Sub SetMaxShiftsPerWeek(ByVal StaffCode As String, ByVal Value_Renamed As Integer)

        For p As Integer = 0 To StaffAPI.Items.Count - 1
            If StaffAPI.Items(p).Code = StaffCode Then
                StaffAPI.Items(p).MaxShiftsPerWeek.Value = Value_Renamed
                Exit Sub
            End If
        Next

    End Sub

End Module
End Namespace
