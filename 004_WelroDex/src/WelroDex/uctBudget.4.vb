' Handles the budget panel's printing, view switching, theming and over-budget warning. ExtSend
' builds a title from the department filter and the selected view. It takes the current grid as
' one print data set and management roster data for the roster week (plus the following week on
' fortnightly rosters) as the other, then opens a print dialog. The two view radio handlers reload
' data and record the chosen view in the local options. Editing the maximum budget writes it to
' the current day's record, raises Changed, and compares it with the weekly total, using
' WageOfTotal to isolate the wage in the timesheet view.
Option Strict Off
Option Explicit On
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class uctBudget
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Builds and shows the print dialog; SendByDepartment is passed straight through to
    ''' ConvertMgmtData for each week.
    ''' </summary>
    Sub ExtSend(ByVal SendByDepartment As Boolean)

        Dim lPrintDataNow As New clPrintData
        Dim lPrintDataNext As New clPrintData
        Dim lsTitle As String = ""
        Dim lbHideHours As Boolean = False
        Dim lsEmployees As String = ""
        Dim lPayGroups As clGroups.clPayGroup

        ' Joins the filtered department names with the separator text, so two names give name,
        ' separator, name; an empty filter leaves lsEmployees empty.
        For liLoop As Integer = 0 To msDepartmentFilter.Count - 1

            If lsEmployees <> "" Then

                lsEmployees = lsEmployees & StringTable.StringTable.GetMessageText(16830)

            End If

            lsEmployees = lsEmployees & msDepartmentFilter(liLoop)

        Next

        ' The title depends on the view and on whether a department filter is set; a filtered
        ' title is the joined names followed by that view's suffix text.
        If radDollars.Checked Then

            If msDepartmentFilter.Count = 0 Then

                lsTitle = GetLocalizedText(521744)

            Else

                lsTitle = lsEmployees & GetLocalizedText(521770)

            End If

        Else

            If msDepartmentFilter.Count = 0 Then

                lsTitle = GetLocalizedText(521598)

            Else

                lsTitle = lsEmployees & GetLocalizedText(521648)

            End If

            ' Only the timesheet view can hide hours: with 17 grid rows, 17 - 1 = 16 exceeds 15
            ' and hours are hidden, while 16 rows gives 15 and they stay.
            lbHideHours = grdCosting.Rows.Count - 1 > 15

        End If

        ' The grid as shown becomes the first data set; the roster week converted from management
        ' data becomes the second.
        lPrintDataNow = CreatePrintData(grdCosting)

        lPayGroups = msubUse.PayGroups

        lPrintDataNext = ConvertMgmtData(App.RosterHelpers.RosterDate, lPayGroups, msubUse, msDepartmentFilter, _
                                         SendByDepartment, _
                                         LocOpts.ShowSurnameLast, App.RosterHelpers.RosterType = enumRosterType.ROTATING_ROSTER, _
                                         App.RosterHelpers.RotationWeek2, _
                                         App.RosterHelpers.RosterType = enumRosterType.TEMPLATE, _
                                         App.RosterHelpers.DepartmentFilter, GlobalSettings.Roster.DoNotPrintUnassignedShiftsOnRoster, False, True, _
                                         Access.Allowed(enumUserPerm.SEE_FINANCIALS), App.RosterHelpers.CurrentStaff)

        ' On a fortnightly roster the week seven days later is converted the same way and
        ' appended. This call differs from the first only in the date and in the flag after the
        ' unassigned-shifts setting, which is True here.
        If GarviDex.FortnightlyRoster Then

            AppendPrintData(lPrintDataNext, ConvertMgmtData(App.RosterHelpers.RosterDate.AddDays(7), lPayGroups, msubUse, msDepartmentFilter, _
                                                            SendByDepartment, _
                                                            LocOpts.ShowSurnameLast, App.RosterHelpers.RosterType = enumRosterType.ROTATING_ROSTER, _
                                                            App.RosterHelpers.RotationWeek2, _
                                                            App.RosterHelpers.RosterType = enumRosterType.TEMPLATE, _
                                                            App.RosterHelpers.DepartmentFilter, GlobalSettings.Roster.DoNotPrintUnassignedShiftsOnRoster, True, True, _
                                                            Access.Allowed(enumUserPerm.SEE_FINANCIALS), App.RosterHelpers.CurrentStaff))

        End If

        ' Outside a capture the roster print form is used; during a capture the payroll print
        ' options form is shown instead, with matching arguments. In both cases the
        ' department-per-page box is hidden before the modal dialog opens.
        If Not AppSettings.ControlHelpers.CaptureInProgress Then

            Dim lPrintForm As New RosterPrinting.RosterPrintForm(App.RosterHelpers.HeaderTitle, App.RosterHelpers.HeaderSubtitle, lsTitle, _
                                                                 StringTable.StringTable.GetMessageText(776582), _
                                                                 StringTable.StringTable.GetMessageText(521788) & Format(App.RosterHelpers.RosterDate, GetLocalizedText(226916)), _
                                                                 lPrintDataNow, GarviDex.FortnightlyRoster, lbHideHours, Nothing, lPrintDataNext, "", Nothing, _
                                                                 False, False, "", True, False, False, False, Nothing, False, "", "", False, enumRosterType.NORMAL_ROSTER)

            GetDepartmentPerPageBox(lPrintForm).Visible = False

            lPrintForm.ShowDialog(Me)

        Else

            Dim lPrintOptions As New PayrollPrinting.PrintOptionsForm(App.RosterHelpers.HeaderTitle, App.RosterHelpers.HeaderSubtitle, lsTitle, _
                                                                      GetLocalizedText(776582), _
                                                                      StringTable.StringTable.GetMessageText(521788) & Format(App.RosterHelpers.RosterDate, StringTable.StringTable.GetMessageText(226916)), _
                                                                      lPrintDataNow, GarviDex.FortnightlyRoster, lbHideHours, Nothing, lPrintDataNext, "", Nothing, _
                                                                      False, False, "", True, False, False, False, Nothing, False, "", "", False, enumRosterType.NORMAL_ROSTER)

            GetDepartmentPerPageBox(lPrintOptions).Visible = False

            lPrintOptions.ShowDialog(Me)

        End If

    End Sub

    ''' <summary>
    ''' Switching views fires CheckedChanged on both buttons, so acting only on the one now checked
    ''' reloads once. Events before initialisation are ignored.
    ''' </summary>
    Private Sub radDollars_CheckedChanged(sender As Object, e As System.EventArgs)

        If mbInitialised = False Then Exit Sub

        If radDollars.Checked Then

            LoadData()

            ' Local options are read, the last-view flag is cleared, and the options are written
            ' back, recording the dollars view as the last one chosen.
            ReadLocOpts(GetParentForm(Me), "", "")

            LocOpts.Roster.LastSelectedViewtimesheetOnBudget = False

            WriteLocOpts(GetParentForm(Me))

        End If

    End Sub

    Private Sub radTimesheet_CheckedChanged(sender As Object, e As System.EventArgs)

        If mbInitialised = False Then Exit Sub

        If radTimesheet.Checked Then

            LoadData()

            ReadLocOpts(GetParentForm(Me), "", "")

            ' Records the timesheet view as the last one chosen; here the options are saved
            ' through SaveFormLayout, not WriteLocOpts.
            LocOpts.Roster.LastSelectedViewtimesheetOnBudget = True

            SaveFormLayout(GetParentForm(Me))

        End If

    End Sub

    ''' <summary>
    ''' Reapplies theme colours on every paint, but not in the designer or before the skin is ready.
    ''' </summary>
    Private Sub uctBudget_Paint(sender As Object, e As PaintEventArgs)

        If IsInDesignMode(Me) Then Exit Sub

        If Not Helpers2.SkinModule.IsSkinReady Then Exit Sub

        Dim lTheme As clsSkin2.clTheme = GetCurrentTheme()

        ' During a capture the cost heading and maximum budget labels keep their colours; the
        ' other labels and controls are themed in every case.
        If Not AppSettings.ControlHelpers.CaptureInProgress Then

            GetCostHeadingLabel(Me).ForeColor = lTheme.FormBody.ForeColor
            GetCostHeadingLabel(Me).BackColor = lTheme.FormBody.BackColor

        End If

        GetWeeklyTotalHeadingLabel(Me).ForeColor = lTheme.FormBody.ForeColor
        GetWeeklyTotalHeadingLabel(Me).BackColor = lTheme.FormBody.BackColor

        If Not AppSettings.ControlHelpers.CaptureInProgress Then

            GetMaxBudgetLabel(Me).ForeColor = lTheme.FormBody.ForeColor
            GetMaxBudgetLabel(Me).BackColor = lTheme.FormBody.BackColor

        End If

        GetDollarLabel(Me).ForeColor = lTheme.FormBody.ForeColor
        GetDollarLabel(Me).BackColor = lTheme.FormBody.BackColor

        radDollars.BackColor = Color.Transparent
        radDollars.ForeColor = lTheme.FormBody.ForeColor

        radTimesheet.BackColor = Color.Transparent
        radTimesheet.ForeColor = lTheme.FormBody.ForeColor

        ' Keeps the wages command group 3 pixels below the budget panel, so the group follows the
        ' panel when its height changes.
        grpWagesCommands.Top = GetBudgetPanel(Me).Top + GetBudgetPanel(Me).Height + 3

        chkShowSubtotal.BackColor = Color.Transparent
        chkShowSubtotal.ForeColor = lTheme.FormBody.ForeColor

    End Sub

    ''' <summary>
    ''' Stores the new maximum for the roster date's day record only when initialised, non-negative
    ''' and different from the stored Single value, so an unchanged value raises no Changed event.
    ''' The alert check below runs whether or not the control is initialised.
    ''' </summary>
    Private Sub updMaxBudget_ValueChanged(sender As Object, e As EventArgs) Handles updMaxBudget.ValueChanged

        If mbInitialised Then

            If updMaxBudget.Value >= 0 Then

                If CSng(updMaxBudget.Value) <> mRosterAPIv2_0.Days(App.RosterHelpers.RosterDate).Budget Then

                    mRosterAPIv2_0.Days(App.RosterHelpers.RosterDate).Budget = CSng(updMaxBudget.Value)

                    RaiseEvent Changed()

                End If

            End If

        End If

        Dim lsBudgetString As String

        ' An empty weekly total falls back to a stored message text, which must then parse as
        ' currency below.
        If lblWeeklyTotal.Text = "" Then

            lsBudgetString = StringTable.StringTable.GetMessageText(245938)

        Else

            lsBudgetString = lblWeeklyTotal.Text

        End If

        lsBudgetString = WageOfTotal(lsBudgetString)

        ' Shows the alert only when a positive maximum is below the total, so a maximum of 0 never
        ' alerts. Currency style accepts grouping separators, so "1,200.00" parses as 1200; text
        ' that is not a number makes Single.Parse throw.
        If CSng(updMaxBudget.Value) < Single.Parse(lsBudgetString, Globalization.NumberStyles.Currency) Then

            If updMaxBudget.Value > 0 Then

                ShowAlert(True)
                Exit Sub

            End If

        End If

        ShowAlert(False)

    End Sub

    ' In the timesheet view the total shows hours followed by the bracketed wage; only the wage
    ' is compared against the budget.
    Private Function WageOfTotal(ByVal lsTotal As String) As String

        ' Example: "38.5 (1,200.00)" has the bracket at index 5 and a trimmed length of 15, so
        ' Substring(6, 15 - 5 - 2) gives "1,200.00". The index is taken before TrimEnd, which
        ' cannot move it because only trailing characters are removed.
        Dim liBracket As Integer = lsTotal.IndexOf("("c)

        If radTimesheet.Checked AndAlso liBracket >= 0 AndAlso lsTotal.TrimEnd().EndsWith(")") Then

            lsTotal = lsTotal.TrimEnd()
            Return lsTotal.Substring(liBracket + 1, lsTotal.Length - liBracket - 2)

        End If

        ' In the dollars view, or when there is no bracketed ending, the text is returned
        ' unchanged.
        Return lsTotal

    End Function

End Class
End Namespace
