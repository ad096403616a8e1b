' Resends a site's daily actual and projected sales for a changed roster, one record per cost
' centre and day. ResendSalesInfo splits the site into its cost centres, or one blank group
' covering every department when none are set up. For each group and each day of the period it
' builds a RosterRecord. The record holds actual sales in its shift end, projected sales through
' InvokeGroupAction, and rostered minutes for worked roles as its hours. The finished records are
' passed together to SendSalesAndBudgets.
Imports ObsaTo.Core
Imports WelroDex.clGroups
Imports Roster2
Imports Rostering.Calculations

Namespace WelroDex
Partial Public Class frmRGSalesAndWages
    Inherits frmRGBaseReport

    ''' <summary>
    ''' The day range starts at StartDate, and each day's roster data is looked up through
    ''' ChangedRoster.Days for that date.
    ''' </summary>
    Public Sub ResendSalesInfo(ByVal Sitecode As String, ByVal ChangedRoster As Roster, ByVal StartDate As DateTime)
        Dim deptshifts As List(Of RosterRecord)
        Dim strGroups As List(Of String)
        Dim ctr, lastCostCentre As Integer
        Dim grPtr, lastGroup As Integer
        Dim dayoffset, lastDay As Integer
        Dim dlyHours As Integer
        Dim emp As RosterRecord
        Dim workedRoles, otherRoles As List(Of String)
        Dim works As clPayGroup
        Dim deptctr, lastDept As Integer
        Dim rolectr, lastRole As Integer
        Dim keyctr, lastDeptKey As Integer
        Dim deptKey, salesKey As String

        deptshifts = New List(Of RosterRecord)
        strGroups = New List(Of String)
        If _comodFiles.GarviDex.CostCentres.Count <> 0 Then
            lastCostCentre = _comodFiles.GarviDex.CostCentres.Count - 1
            For ctr = 0 To lastCostCentre
                strGroups.Add(_comodFiles.GarviDex.CostCentres(ctr))
            Next
        Else
            ' A blank group stands for the whole site, and later branches total it over every
            ' department of the day.
            strGroups.Add("")
        End If

        lastGroup = strGroups.Count - 1
        For grPtr = 0 To lastGroup
            ' Fortnightly rosters cover offsets 0 to 13, others 0 to 6.
            If _comodFiles.GarviDex.FortnightlyRoster Then
                lastDay = 13
            Else
                lastDay = 6
            End If
            For dayoffset = 0 To lastDay
                dlyHours = 0
                If strGroups(grPtr) = "" Then
                    ' Sales are scaled by 100 and rounded by CInt as they are added, so 10.50 and
                    ' 4.25 give 1050 + 425 = 1475.
                    lastDept = ChangedRoster.Days(StartDate.AddDays(dayoffset)).DepartmentInfo.Count - 1
                    For deptctr = 0 To lastDept
                        salesKey = ChangedRoster.Days(StartDate.AddDays(dayoffset)).DepartmentInfo.Keys(deptctr)
                        dlyHours = CInt(dlyHours + ChangedRoster.Days(StartDate.AddDays(dayoffset)).DepartmentInfo(salesKey).OverrideActualSales * 100)
                    Next
                Else
                    dlyHours = CInt(ChangedRoster.Days(StartDate.AddDays(dayoffset)).DepartmentInfo(strGroups(grPtr)).OverrideActualSales * 100)
                End If

                emp = New RosterRecord
                ' A zero or negative total leaves the shift end at its default.
                If dlyHours > 0 Then
                    emp.SetShiftEnd(dlyHours)
                End If

                workedRoles = New List(Of String)
                otherRoles = New List(Of String)
                ' Roles come from the groups in force at StartDate, so every day in the period
                ' uses the same worked roles.
                works = CType(GetGroupsAt(_comodFiles.Groups, StartDate), clPayGroup)
                lastRole = works.Roles.Count - 1
                For rolectr = 0 To lastRole
                    If works.Roles(rolectr).IsWorked Then
                        workedRoles.Add(works.Roles(rolectr).Name)
                    Else
                        otherRoles.Add(works.Roles(rolectr).Name)
                    End If
                Next

                SetRecordSiteCode(emp, Sitecode)
                emp.Department = strGroups(grPtr)
                emp.RosterDate = Format(StartDate.AddDays(dayoffset), "")
                If strGroups(grPtr) = "" Then
                    lastDeptKey = ChangedRoster.Days(StartDate.AddDays(dayoffset)).DepartmentInfo.Count - 1
                    For keyctr = 0 To lastDeptKey
                        deptKey = ChangedRoster.Days(StartDate.AddDays(dayoffset)).DepartmentInfo.Keys(keyctr)
                        ' For the site-wide group, each department's projected sales times 100 is
                        ' added to the record's current shift start and passed on, one call per
                        ' department.
                        InvokeGroupAction(emp, emp.GetShiftStart() + ChangedRoster.Days(StartDate.AddDays(dayoffset)).DepartmentInfo(deptKey).ProjectedSales * 100)
                    Next
                Else
                    InvokeGroupAction(emp, ChangedRoster.Days(StartDate.AddDays(dayoffset)).DepartmentInfo(strGroups(grPtr)).ProjectedSales * 100)
                End If

                ' Hours are the minutes rostered that day for worked roles only, with breaks added
                ' according to the site's break settings.
                emp.SetHours(RosterCalculations2.TotalMinutesRostered(ChangedRoster.Days(StartDate.AddDays(dayoffset)), workedRoles, _comodFiles.SiteSettings.Breaks.Use, _comodFiles.SiteSettings.Breaks.InsertWhenLongerThan, _comodFiles.SiteSettings.Breaks.InsertMinutes))
                deptshifts.Add(emp)
            Next
        Next

        ' Nothing is sent if no records were built.
        If deptshifts.Count > 0 Then
            SendSalesAndBudgets(Sitecode, deptshifts, False)
        End If
    End Sub

End Class
End Namespace
