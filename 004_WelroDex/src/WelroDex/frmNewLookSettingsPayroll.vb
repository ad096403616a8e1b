' Payroll settings form that swaps its original controls for new-look counterparts at
' construction. On Done, choosing the legacy look asks the user to confirm a restart. It then runs
' the original OK handler and saves the machine setting that turns off the new look. Finally it
' closes every open form.
Namespace WelroDex
Public Class frmNewLookSettingsPayroll

    Public Sub New()

        InitializeComponent()

        ' The legacy-look option is shown only when the roster is not fortnightly.
        nckLegacyLook.Visible = Not App.RosterHelpers.IsFortnightly

        ' Each call pairs an original control with the new-look control that takes its place.
        AppSettings.ControlHelpers.ReplaceControl(chkEnableOnboarding, nckEnableOnboarding)
        AppSettings.ControlHelpers.ReplaceControl(chkByStaffCode, nckPayrollCodeOrder)
        AppSettings.ControlHelpers.ReplaceControl(chkHideEmptyTSCols, nckPrintEmptyColumns)
        AppSettings.ControlHelpers.ReplaceControl(chkDollarsOnTSSummary, nckShowDollarsOnTS)
        AppSettings.ControlHelpers.ReplaceControl(chkHrsAndCodesOnSummary, nckShowHoursAndCodesOnTS)
        AppSettings.ControlHelpers.ReplaceControl(chkShowPayGroupsOnTSSummary, nckShowPayGroupsOnTSSummary)
        AppSettings.ControlHelpers.ReplaceControl(chkMinHoursOnTS, nckShowMinHours)
        AppSettings.ControlHelpers.ReplaceControl(gchkSortFirst, nckSortByFirstName)
        AppSettings.ControlHelpers.ReplaceControl(chkTimeSort, nckAlsoOnTS)
        AppSettings.ControlHelpers.ReplaceControl(chkJobCostByRole, nckJobCostByRole)
        AppSettings.ControlHelpers.ReplaceControl(btnCancel, nbtCancel)
        AppSettings.ControlHelpers.ReplaceControl(btnOK, nbtDone)

    End Sub

    Private Sub nbtDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nbtDone.Click

        If nckLegacyLook.Checked Then

            If MessageDialogs.MessageBoxCompat.ShowMessage(Me,
                    "Changing this setting requires the program to restart. Continue?",
                    MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2, Nothing) <> DialogResult.OK Then

                ' Clearing the box on cancel keeps the form consistent with the unchanged setting.
                nckLegacyLook.Checked = False

                Exit Sub

            End If

            ' Reusing the original OK handler applies the other payroll settings before the look
            ' changes.
            btnOK_Click(sender, e)
            ' Machine settings are reloaded before UseNewLook is changed and written back.
            ReadMachineSettings()

            _comodFiles.Machine.UseNewLook = False
            WriteMachineSettings()

            ' Iterating backwards matters because closing a form removes it from OpenForms, so a
            ' forward index would skip entries.
            For i As Integer = My.Application.OpenForms.Count - 1 To 0 Step -1
                My.Application.OpenForms(i).Close()
            Next

        End If

    End Sub

End Class
End Namespace
