' Sizes the leave calendar, sorts the request grid and shows the department filter for the leave
' form. The resize handlers step nlcMain's days across and down within fixed bounds, then call
' CalSizeChanged. CalSizeChanged saves that pair into the local options under the current window
' state, and RestoreCalendarLayout reads the same pair back for the matching state. The department
' handlers copy checks from cboDepartments into cmbDeptFilter, then rerun its collapse handling so
' the filter takes effect.
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Partial Public Class frmNewLookLeave
    Inherits frmCombinedLeaveUnavailability

    Private Sub RestoreCalendarLayout(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If DesignMode Then Exit Sub

        ' Maximized and normal windows keep separate sizes, under the same keys that
        ' CalSizeChanged writes.
        If Me.WindowState = FormWindowState.Maximized Then
            nlcMain._DaysAcross = LocOpts.Roster.NlLeaveCal_Across_Maximised
            nlcMain._DaysDown = LocOpts.Roster.NlLeaveCal_Down_Maximised
        Else
            nlcMain._DaysAcross = LocOpts.Roster.NlLeaveCal_Across_Normal
            nlcMain._DaysDown = LocOpts.Roster.NlLeaveCal_Down_Normal
        End If
    End Sub

    Private Sub UpdateNavPanelVisibility(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim d As Int32
        Dim DaysTop As Int32 = pnlcalNav.Controls.Count - 1

        ' Every nav control is hidden, the calendar's container is shown and the print button is
        ' raised, and then every nav control is shown again.
        For d = 0 To DaysTop
            pnlcalNav.Controls(d).Visible = False
        Next

        nlcMain.Parent.Visible = True
        btnPrintCal.BringToFront()

        Dim n As Int32
        Dim NavTop As Int32 = pnlcalNav.Controls.Count - 1
        For n = 0 To NavTop
            pnlcalNav.Controls(n).Visible = True
        Next
    End Sub

    Private Sub ShrinkCalendarDays(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' DaysDown never drops below 2: 3 becomes 2, and 2 stays 2. The size is saved either way.
        If nlcMain._DaysDown > 2 Then
            nlcMain._DaysDown = nlcMain._DaysDown - 1
        End If
        CalSizeChanged()
    End Sub

    ''' <summary>
    ''' Only DaysAcross is capped at 31. DaysDown grows by the same step while it is below 20.
    ''' </summary>
    Private Sub GrowCalendarDays(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nlbtnmoredays.Click
        If nlcMain._DaysAcross < 31 Then
            nlcMain._DaysAcross += 1
            If nlcMain._DaysDown < 20 Then nlcMain._DaysDown += 1
        End If
        CalSizeChanged()
    End Sub

    Private Sub ExpandCalendarRows(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' DaysDown is capped at 20: 19 becomes 20, and 20 stays 20.
        If nlcMain._DaysDown < 20 Then
            nlcMain._DaysDown = nlcMain._DaysDown + 1
        End If
        CalSizeChanged()
    End Sub

    ''' <summary>
    ''' Only DaysAcross is kept at 3 or more. DaysDown shrinks by the same step while it is above 2.
    ''' </summary>
    Private Sub CDR_DaysDown_Less_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If nlcMain._DaysAcross > 3 Then
            nlcMain._DaysAcross -= 1
            If nlcMain._DaysDown > 2 Then nlcMain._DaysDown -= 1
        End If
        CalSizeChanged()
    End Sub

    Public Sub CalSizeChanged()
        ' Options are reloaded first, so only the two values for the current window state change
        ' before the write.
        ReadLocOpts(Me, "", "")
        If Me.WindowState = FormWindowState.Maximized Then
            ' For example, a maximized form with 10 across and 6 down stores 10 and 6 in the
            ' Maximised pair and leaves the Normal pair as it was read.
            LocOpts.Roster.NlLeaveCal_Across_Maximised = nlcMain._DaysAcross
            LocOpts.Roster.NlLeaveCal_Down_Maximised = nlcMain._DaysDown
        Else
            LocOpts.Roster.NlLeaveCal_Across_Normal = nlcMain._DaysAcross
            LocOpts.Roster.NlLeaveCal_Down_Normal = nlcMain._DaysDown
        End If
        WriteLocOpts(Me)
    End Sub

    Private Sub SortRequestsGrid(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nrdByDefault.CheckedChanged

        With ngrRequests
            ' Each option sorts ascending on its own column. If none is checked, the grid order is
            ' left as it is.
            If nrdByDefault.Checked Then
                ngrRequests.Sort(SortFlags.Ascending, .Cols("Default"))
            ElseIf nrdName.Checked Then
                ngrRequests.Sort(SortFlags.Ascending, .Cols.IndexOf("Name"))
            ElseIf nrdFromDate.Checked Then
                ngrRequests.Sort(SortFlags.Ascending, .Cols("StartDate"))
            End If
        End With

    End Sub

    Private Sub ApplyDeptFilterVisibility(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If DesignMode Then Exit Sub

        ' This class's override returns False, so the restrictions label is shown.
        lblDeptRestrictionsInPlace.Visible = Not IgnoreDeptRestrictions()
        ' The panel is only hidden here, never shown, and only when departments are not in use.
        If Not Depts.Use Then pnlDepts.Visible = False
        cmbDeptFilter_Collapsed(cmbDeptFilter, Nothing)
        MakeFilteredStaffList()
    End Sub


    Public Overrides Function IgnoreDeptRestrictions() As Boolean
        IgnoreDeptRestrictions = False
    End Function

    Public Overrides Function FiltersPresent() As Boolean
        ' The result simply mirrors Depts.Use.
        If Depts.Use = False Then
            Return False
        Else
            Return True
        End If
    End Function


    Private Sub SyncDeptFilterChecks(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim DCount As Int32 = cboDepartments.Items.Count - 1
        ' The checks in cmbDeptFilter are cleared by position using cboDepartments' item count, so
        ' both lists are expected to hold the departments at the same positions.
        For i = 0 To DCount
            cmbDeptFilter.SetItemChecked(i, False)
        Next

        Dim CCount As Int32 = cboDepartments.CheckedItems.Count - 1
        For i = 0 To CCount

            Dim ItemTop As Int32 = cmbDeptFilter._Items.Count - 1
            ' For each checked department, the first equal filter item is checked. Exit For leaves
            ' any later duplicate unchecked.
            For y = 0 To ItemTop
                If (cmbDeptFilter._Items(y)) = cboDepartments.CheckedItems(i) Then
                    cmbDeptFilter.SetItemChecked(y, True)
                    Exit For
                End If
            Next

        Next

        ' The new checks are applied as if the filter dropdown had just closed.
        cmbDeptFilter_Collapsed(cmbDeptFilter, Nothing)
    End Sub

End Class
End Namespace
