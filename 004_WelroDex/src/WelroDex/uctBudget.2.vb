' A user control for budgets that holds a maximum-budget spinner and a one-row grid with a column
' per department, both filled from the shared roster objects. ExtInitialise supplies the roster
' references the other methods read, sizes the panel and picks the view mode.
' UpdateRosterObjectRef swaps those references later without touching the UI. SetDepartmentFilter
' rebuilds the grid and ends by calling RefreshMe. Values set by code detach their change handlers
' so they are not treated as user edits.
Imports SolriNia.Core
Imports ObsaTo.Core


Namespace WelroDex
Partial Public Class uctBudget
    Inherits System.Windows.Forms.UserControl


    Public Sub SetDepartmentFilter(Departments As List(Of String), RosterMayHaveChanged As Boolean)
        msDepartmentFilter = Departments
        dgMaximumBudget.Columns.Clear()
        dgMaximumBudget.Rows.Clear()
        ' An empty filter means every department, with blank names skipped. A non-empty filter
        ' gives exactly one column per listed name.
        If msDepartmentFilter.Count > 0 Then

            For iColCount As Integer = 0 To msDepartmentFilter.Count - 1
                SetupBudgetDepartments(msDepartmentFilter(iColCount))
            Next

        Else

            For i = 0 To AllDepartments.Count - 1
                If AllDepartments(i) <> "" Then
                    SetupBudgetDepartments(AllDepartments(i))
                End If
            Next
        End If

        If dgMaximumBudget.Columns.Count > 0 Then

            ' The grid keeps a single row, and each cell holds the budget for the department in
            ' its column header.
            If dgMaximumBudget.Rows.Count = 0 Then
                dgMaximumBudget.Rows.Add()
            End If

            If GlobalSettings.Roster.EnableBudgetDollarCheckByDepartment Then
                For i = 0 To dgMaximumBudget.Columns.Count - 1
                    ' The handler is detached so that filling cells from mRoster does not raise
                    ' CellValueChanged as if the user had edited them.
                    RemoveHandler dgMaximumBudget.CellValueChanged, AddressOf dgMaximumBudget_CellValueChanged
                    dgMaximumBudget.Rows(0).Cells(i).Value = mRoster(dgMaximumBudget.Columns(i).HeaderText)
                    AddHandler dgMaximumBudget.CellValueChanged, AddressOf dgMaximumBudget_CellValueChanged
                Next
            End If

        End If

        RefreshMe(RosterMayHaveChanged)

    End Sub
    Public Function GetNewDepartmentFilter() As List(Of String)
        ' This returns the same list object that SetDepartmentFilter stored, not a copy.
        Return msDepartmentFilter

    End Function
    Public Sub UpdateRosterObjectRef(ByRef Roster As clRoster, ByRef RosterAPIv1_0 As SolriNia.Core.Roster, ByRef RosterAPIv2_0 As ObsaTo.Core.Roster, ByVal Submitted As clSubmitted)
        mRoster = Roster
        mRosterAPIv1_0 = RosterAPIv1_0
        mRosterAPIv2_0 = RosterAPIv2_0
        mSubmitted = Submitted
    End Sub

    Public Sub ExtInitialise(ByRef Roster As clRoster, ByRef RosterAPIv1_0 As SolriNia.Core.Roster, ByRef RosterAPIv2_0 As ObsaTo.Core.Roster, ByVal Width As Integer, ByVal Height As Integer)

        mRoster = Roster
        mRosterAPIv1_0 = RosterAPIv1_0
        mRosterAPIv2_0 = RosterAPIv2_0

        If Not Global.AppSettings.ControlHelpers.CaptureInProgress Then
            If Global.Helpers2.SkinModule.IsSkinReady Then
                ' When the skin is ready, 135 is taken off the height instead of 88. For Height
                ' 600 the panel is 465 high rather than 512.
                pnlBudget.SetBounds(3, 3, Width - 22, Height - 135)
            Else
                pnlBudget.SetBounds(3, 3, Width - 22, Height - 88)
            End If
        End If

        If LocOpts.Roster.LastSelectedViewtimesheetOnBudget Then
            radTimesheet.Checked = True
        Else
            radDollars.Checked = True
        End If

        ' The handler is detached so that loading the day's budget does not fire
        ' updMaxBudget_ValueChanged.
        RemoveHandler updMaxBudget.ValueChanged, AddressOf updMaxBudget_ValueChanged
        updMaxBudget.Value = mRosterAPIv2_0.Days(Global.App.RosterHelpers.RosterDate).Budget
        AddHandler updMaxBudget.ValueChanged, AddressOf updMaxBudget_ValueChanged

        updMaxBudget.Visible = GlobalSettings.Roster.EnableBudgetDollarCheck
        lblMaxBudget.Visible = GlobalSettings.Roster.EnableBudgetDollarCheck
        If Not Global.AppSettings.ControlHelpers.CaptureInProgress Then
            lblDollar.Visible = GlobalSettings.Roster.EnableBudgetDollarCheck
        End If
        dgMaximumBudget.Visible = GlobalSettings.Roster.EnableBudgetDollarCheckByDepartment

        mbInitialised = True

    End Sub

    Public Sub DisableFinancials()
        ' Without permission the view is forced to timesheet, and both radio buttons are hidden so
        ' dollars cannot be chosen.
        If Not Access.Allowed(enumUserPerm.SEE_FINANCIALS) Then
            With radTimesheet
                .Checked = True
                .Visible = False
            End With
            radDollars.Visible = False
        End If
    End Sub

End Class
End Namespace
