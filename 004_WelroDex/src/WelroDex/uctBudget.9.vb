' Builds a costing timesheet from a roster and reacts to edits in the maximum-budget grid.
' CreateCostingSubmitted takes pay groups and staff from the given timesheet when it has any.
' Otherwise it uses the group in force at the roster start and the staff passed in. It then fills
' each day and allocates paid shifts to pay minutes under the customised award. The grid handler
' stores the edited value in the roster's costing map, raises Changed, and sets the alert by
' comparing the value with the weekly total.
Imports App

Namespace WelroDex
Partial Public Class uctBudget
    Inherits System.Windows.Forms.UserControl

    Public Function CreateCostingSubmitted(ByVal frm As Form, ByVal SiteCode As String, ByVal Timesheet As clSubmitted, ByVal Roster As clRoster, ByVal Staff As clStaff) As clSubmitted
        Dim objSubmittedNew As New clSubmitted
        Dim a2WeekBaseTS As New modSubmitted.EightFourTwoWeekBaseTS

        Dim LatestStart As Date = RosterHelpers.RosterDate
        objSubmittedNew.TimeSheetStartDate = LatestStart

        If Timesheet.PayGroups.Groups.Count <> 0 Then
            objSubmittedNew.PayGroups = Timesheet.PayGroups
        Else
            objSubmittedNew.PayGroups = GetGroupAt(Groups, LatestStart)
        End If

        If Timesheet.Staff.Count <> 0 Then
            objSubmittedNew.Staff = Timesheet.Staff
        Else
            objSubmittedNew.Staff = Staff
        End If

        Dim objStaff As clStaff = objSubmittedNew.Staff
        Dim objPayGroup As clGroups.clPayGroup = objSubmittedNew.PayGroups

        InitialiseSubmittedColumns(objSubmittedNew, objPayGroup)

        ' The fourth argument is True when the roster is weekly rather than fortnightly.
        a2WeekBaseTS = LoadTimesheetBase(frm, True, "", GarviDex.FortnightlyRoster = False, LatestStart, objPayGroup, True, False)

        ' Days are indexed from 0, so a fortnight covers 0 to 13 and a week covers 0 to 6.
        Dim lintMaxDay As Integer = IIf(GarviDex.FortnightlyRoster = True, 13, 6)
        Dim lintDay As Integer = 0

        While lintDay <= lintMaxDay
            ' Template rosters get an empty holiday-part list, so no public or local holiday
            ' periods apply to them.
            If RosterHelpers.RosterType <> modEnums.enumRosterType.TEMPLATE Then
                objSubmittedNew.DayPHParts(lintDay) = GetDaysParts(LatestStart.AddDays(lintDay), PubHols, LocHols, True, Nothing)
            Else
                objSubmittedNew.DayPHParts(lintDay) = New List(Of clPeriod)
            End If
            objSubmittedNew.UpdateDay(objStaff, New List(Of String), LatestStart, lintDay, Roster, Nothing, Nothing, True, LocOpts.ShowSurnameLast, True, Nothing)
            lintDay += 1
        End While

        RosterHelpers.FillSubmittedRows(objSubmittedNew)

        ' A timesheet's own allowance list wins over the site list; without the custom flag or any
        ' site allowances, the list is empty.
        If GarviDex.Custom.UsesOptAllow AndAlso SiteSettings.OptAllow.Count > 0 Then
            If Timesheet.OptAllow IsNot Nothing Then
                objSubmittedNew.OptAllow = Timesheet.OptAllow
            Else
                objSubmittedNew.OptAllow = SiteSettings.OptAllow
            End If
        Else
            objSubmittedNew.OptAllow = New List(Of clOptAllowance)
        End If

        Dim objAward As ObsaTo.Core.CustomisedAward = ApplyCustomisedAward(objSubmittedNew, CustomisedAwardBatches.Items("").CustomisedAward)

        ' This step runs after days, rows, allowances and the award are all set on
        ' objSubmittedNew.
        objSubmittedNew.AllocateAllPaidShiftsToPayMinutes(Me.ParentForm, SiteCode, objStaff, LatestStart, True, RosterHelpers.GetSubmittedForPrinting(frm, LatestStart, True), Roster, a2WeekBaseTS, True, Not GarviDex.FortnightlyTimesheet, objAward, True)

        Return objSubmittedNew
    End Function

    ''' <summary>
    ''' Empty here; derived controls override it to show or hide the alert.
    ''' </summary>
    Protected Overridable Sub ShowAlert(ByVal bolShow As Boolean)
    End Sub

#Region "spread"


    Private Sub dgMaximumBudget_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        'Check that when it's day cell is changed, the money section is in line with the maximum extended value
        Dim dblVal As Single = dgMaximumBudget.Rows(0).Cells(e.ColumnIndex).Value

        ' The column header text is the key into the costing map.
        mRoster.CostingSubmitted(dgMaximumBudget.Columns(e.ColumnIndex).HeaderText) = dblVal

        RaiseEvent Changed()

        ' With more than one department filtered, no alert is shown or cleared.
        If msDepartmentFilter.Count > 1 Then Exit Sub

        Dim strTotal As String
        If lblWeeklyTotal.Text <> "" Then
            strTotal = lblWeeklyTotal.Text
        Else
            strTotal = ""
        End If

        strTotal = WageOfTotal(strTotal)

        ' The alert shows only for a positive value below the total. With a total of 500, a value
        ' of 400 shows it, while 600 or 0 hides it.
        If dblVal >= Single.Parse(strTotal, Globalization.NumberStyles.Currency) Then
            ShowAlert(False)
        ElseIf dblVal > 0 Then
            ShowAlert(True)
        Else
            ShowAlert(False)
        End If
    End Sub
#End Region

End Class
End Namespace
