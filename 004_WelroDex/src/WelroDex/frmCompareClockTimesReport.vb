' Lets the user pick a staff member and a start date, then confirm with OK. The constructor fills
' the staff list, Load backdates the start by one timesheet period, and OK closes the dialog.
Namespace WelroDex
Public Class frmCompareClockTimesReport

    Sub New(staff As clStaff)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        For Each item In staff
            cboStaff.Items.Add(item.FullName(False, True, False, False))
        Next item
        ' Selecting index 0 needs at least one staff item, or it throws.
        cboStaff.SelectedIndex = 0
    End Sub
    Private Sub frmCompareClockTimesReport_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Backdates 14 days when GarviDex.FortnightlyTimesheet is True, otherwise 7.
        dtpFrom.Value = (Now()).AddDays(If(GarviDex.FortnightlyTimesheet, -14, -7))
    End Sub
    Private Sub OKButton_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click
        ' On a modal form, setting DialogResult closes it and returns OK from ShowDialog.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
End Class
End Namespace
