Namespace DataLibrary
Partial Friend Class PrintOptionsForm
    Inherits DepartmentPrinting.PrintOptionsForm


    Public Sub New()

    End Sub


    Public Sub SwapInNewControls()
        AppSettings.ControlHelpers.ReplaceControl(pnlColors, nlPnlColors)
        AppSettings.ControlHelpers.ReplaceControl(pnldeptPerPage, nlpnldeptPerPage)
        AppSettings.ControlHelpers.ReplaceControl(pnlDepts, nlpnldepts)
        AppSettings.ControlHelpers.ReplaceControl(pnlFilters, nlPnlFilters)
        AppSettings.ControlHelpers.ReplaceControl(pnlpaygroup, nlPnlPayGroup)
        AppSettings.ControlHelpers.ReplaceControl(pnlprintnames, nlpnlprintnames)
        AppSettings.ControlHelpers.ReplaceControl(pnlShow, nlpnlshow)
        AppSettings.ControlHelpers.ReplaceControl(btnClose, nlbtnClose)
        AppSettings.ControlHelpers.ReplaceControl(btnExport, nlbtnExport)
        AppSettings.ControlHelpers.ReplaceControl(btnPageSetup, nlbtnPageSetup)
        AppSettings.ControlHelpers.ReplaceControl(btnPrint, nlbtnPrint)
        AppSettings.ControlHelpers.ReplaceControl(btnPreview, nlbtnPreview)
        AppSettings.ControlHelpers.ReplaceControl(chkDepartmentPerPage, nlchkDepartmentPerPage)
        AppSettings.ControlHelpers.ReplaceControl(chkDepartmentsList, nlchkDepartmentsList)
        AppSettings.ControlHelpers.ReplaceControl(chkOpt, nlchkOpt)
        AppSettings.ControlHelpers.ReplaceControl(chkOpt2, nlchkOpt2)
        AppSettings.ControlHelpers.ReplaceControl(chkPrintNames, nlchkPrintNames)
        AppSettings.ControlHelpers.ReplaceControl(chkSelectAll, nlchkSelectAll)
        AppSettings.ControlHelpers.ReplaceControl(radPrintHourlyBreakdown, nlradPrintHourlyBreakdown)
        AppSettings.ControlHelpers.ReplaceControl(radPrintShifts, nlradPrintShifts)
        AppSettings.ControlHelpers.ReplaceControl(radStandard, nlradstandard)
        ' The form has no border, so the title bar is the only visible caption and has to follow
        ' every change to Text.
        AddHandler Me.TextChanged, AddressOf Me.TitleTextChanged
    End Sub

    Public Sub TitleTextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        nltitlebar.Text = Me.Text
    End Sub

    ''' <summary>
    ''' This copy also covers any Text set before SwapInNewControls attached the TextChanged
    ''' handler.
    ''' </summary>
    Private Sub TitleLabelSet(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        nltitlebar.Text = Me.Text
    End Sub

    Public Overrides Sub showDeptsPanel(ByVal Show As Boolean)
        If Show Then
            pnlDepts.Visible = True
            ' 695 x 510 matches the designer MaximumSize. Change both together, or the larger
            ' value will be clamped.
            Me.Width = 695
            Me.Height = 510
        Else
            pnlDepts.Visible = False
            ' MinimumSize is 434 x 510, so hiding the departments narrows the form and keeps the
            ' height at 510.
            Me.Size = Me.MinimumSize
        End If

    End Sub

End Class
End Namespace
