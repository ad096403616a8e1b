' Trims a timesheet down to the shifts that belong on one site's payroll, then passes it to
' Replace as that site's PAYROLL timesheet. The public function checks each collated staff row and
' calls RemoveShiftsForStaff to strip all of a rejected staff member's shifts. Timesheet is ByRef
' and edited in place, so the caller's copy loses those shifts too.
Imports System.ServiceModel
Imports ObsaTo.Core

Imports WelroDex.AwardUtilsv2_0.modAPIAwardCollatedRowv2_0
Imports WelroDex.ExportUtilsv2_0
Imports WelroDex.GroupsUtilsv2_0
Imports WelroDex.OptimizationUtilsv2_0
Imports WelroDex.PeriodUtilsv2_0
Imports WelroDex.StaffUtilsv2_0
Imports WelroDex.MessageBox
Imports WelroDex.PayGroupUtilsv2_0
Imports WelroDex.TimesheetDeptInfoUtilsv2_0

Namespace WelroDex.TimesheetUtilsv2_0
Partial Public Module modAPITimesheetv2_0
    Public Function CentralisedCreateAndUploadPayFileFromMainTsh_API(ByVal WL As ObsaTo.Core, ByVal PayrollGarviDex As ObsaTo.Core.GarviDexSettings, ByVal SubSites As List(Of String), ByVal stfUse As ObsaTo.Core.StaffList, ByRef Timesheet As ObsaTo.Core.Timesheet, ByVal MainSiteIndex As Integer, ByVal CurrentSiteIndex As Integer, ByRef outError As String) As Boolean

        Dim collatedRows As Dictionary(Of String, AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.CollatedTimesheetRow) = GetCollatedTimesheetRows(Timesheet)

        For I = collatedRows.Keys.Count - 1 To 0 Step -1
            Dim collatedRow As AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.CollatedTimesheetRow = collatedRows(collatedRows.Keys(I))

            ' Non-payroll staff are removed only on a sub-site; on the main site they go on to the
            ' staff-list checks below.
            If collatedRow.IsNonPayrollEntry(stfUse) AndAlso CurrentSiteIndex <> MainSiteIndex Then
                RemoveShiftsForStaff(Timesheet, collatedRow.StaffCode)
            Else
                ' A staff code missing from stfUse gives -1, and that staff member's shifts are
                ' dropped.
                Dim staffListIndex As Integer = IndexOf(stfUse, collatedRow.StaffCode, True)
                If staffListIndex = -1 Then
                    RemoveShiftsForStaff(Timesheet, collatedRow.StaffCode)
                Else
                    ' Staff with no sites, or not listed under the current site, are removed, so a
                    ' shift is paid only through a site the staff member belongs to.
                    If stfUse.Items(staffListIndex).Sites.Count = 0 OrElse Not stfUse.Items(staffListIndex).Sites.Contains(PayrollGarviDex.Sites(CurrentSiteIndex).SiteName) Then
                        RemoveShiftsForStaff(Timesheet, collatedRow.StaffCode)
                    Else
                        'NOt a fan of this logic but sitting in the corner pondering
                        If MainSiteIndex = CurrentSiteIndex Then
                            ' On the main site, staff also listed under any sub-site are removed.
                            ' For example, sites {Main, SubA} with SubA in SubSites means the
                            ' staff member is kept for SubA and dropped from Main.
                            For SI = 0 To SubSites.Count - 1
                                If stfUse.Items(staffListIndex).Sites.Contains(SubSites.Item(SI)) Then
                                    RemoveShiftsForStaff(Timesheet, collatedRow.StaffCode)
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                End If
            End If
        Next

        ' The Boolean result and any outError text come straight from Replace.
        Return Replace(WL, PayrollGarviDex.Sites(CurrentSiteIndex).SiteName, ObsaTo.Core.TimesheetType.PAYROLL, Timesheet, outError)

    End Function

    Private Sub RemoveShiftsForStaff(ByRef Timesheet As ObsaTo.Core.Timesheet, ByVal staffCode As String)
        For I As Integer = 0 To Timesheet.Days.Items.Count - 1
            Dim day As ObsaTo.Core.Timesheet.Day = Timesheet.Days(Timesheet.Days.Items.Keys(I))

            ' This loop runs backwards so that RemoveAt(J) never moves a shift that has not been
            ' checked yet.
            For J As Integer = day.Shifts.Count - 1 To 0 Step -1
                If day.Shifts.Item(J).StaffCode = staffCode Then
                    day.Shifts.RemoveAt(J)
                End If
            Next
        Next
    End Sub
End Module
End Namespace
