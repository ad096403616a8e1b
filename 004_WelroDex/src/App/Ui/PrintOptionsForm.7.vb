' Each handler reloads the local options, stores its print choice as the last-selected timesheet
' print option if its radio button is checked, and saves the options, so the next print starts
' from that choice.
Imports WelroDex
Imports WelroDex._comodSerialise
Imports WelroDex._comodFiles

Namespace App.Ui
Partial Friend Class PrintOptionsForm
    Inherits System.Windows.Forms.Form

#Region "Class Forms Variable Declarations"

    Shared _cachedInstance As PrintOptionsForm
#End Region

    Private Sub ApplyTimesheetOption(sender As Object, e As EventArgs)
        ' Skips all option reading and writing once the form is flagged to close.
        If _closeRequested Then Exit Sub
        ReadLocOpts(Me, "", "")
        If rdoPrintTimesheet.Checked Then
            LocOpts.Time.LastSelectedPrintTSOpt = modEnums.enmLastSelectedPrintTS.PRINT_TIMESHEET
        End If
        WriteLocOpts(Me)
    End Sub

    Private Sub ApplyPayGroupOption(sender As Object, e As EventArgs) Handles rdoPrintByPayGroup.CheckedChanged
        If _closeRequested Then Exit Sub
        ReadLocOpts(Me, "", "")
        ' CheckedChanged fires both for the button being checked and for the one being unchecked,
        ' so only the checked one changes the value, though both save the options.
        If rdoPrintByPayGroup.Checked Then
            LocOpts.Time.LastSelectedPrintTSOpt = modEnums.enmLastSelectedPrintTS.PRINT_BY_PAY_GROUP
        End If
        WriteLocOpts(Me)
    End Sub

    Private Sub ApplyHoursByDepartmentOption(sender As Object, e As EventArgs)
        If _closeRequested Then Exit Sub
        ReadLocOpts(Me, "", "")
        If rdoPrintHoursByDepartment.Checked Then
            LocOpts.Time.LastSelectedPrintTSOpt = modEnums.enmLastSelectedPrintTS.PRINT_BY_DEPARTMENT
        End If
        WriteLocOpts(Me)
    End Sub

    Private Sub ApplyDetailedOption(sender As Object, e As EventArgs)
        If _closeRequested Then Exit Sub
        ReadLocOpts(Me, "", "")
        If rdoPrintDetailedComparison.Checked Then
            LocOpts.Time.LastSelectedPrintTSOpt = modEnums.enmLastSelectedPrintTS.PRINT_DETAILED
        End If
        WriteLocOpts(Me)
    End Sub
End Class
End Namespace
