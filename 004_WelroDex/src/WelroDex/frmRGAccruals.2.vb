' Builds the accruals report form: loading sets the report ID, a title stamped with the current
' date in a localized format, and the form's skin. LoadSteps adds three ordered steps and routes
' site and staff events to LoadStaff, which hands the chosen sites to the staff selector.
Namespace WelroDex
Partial Public Class frmRGAccruals
    Inherits frmRGBaseReport

    Private Sub HandleFormLoad(sender As Object, e As EventArgs)
        ReportID = CStr(GetLocalizedText(551204))
        ReportTitle = StringTable.StringTable.GetMessageText(551216) & Format(GetCurrentDateTime(), StringTable.StringTable.GetMessageText(551264))
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
        Me.Loading = False
    End Sub

    Public Overrides Sub LoadSteps()
        Dim CurrentStep As Integer = -1

        ' Both events go to LoadStaff, so the staff collector's site list follows the site grid.
        AddHandler _siteListSelection.GridSelectionChanged, AddressOf LoadStaff
        AddHandler _staffSelection.RefreshSiteList, AddressOf LoadStaff

        CurrentStep = AddStep(StringTable.StringTable.GetMessageText(548636), StringTable.StringTable.GetMessageText(548664), 0, Nothing)
        AddCollectorToStep(CurrentStep, _siteListSelection, DockStyle.Fill)
        ' This step shows a selection tab rather than a collector control.
        CurrentStep = AddStep(CStr(GetLocalizedText(551304)), StringTable.StringTable.GetMessageText(551346), 1, CType(GetSelectionTab(Me), C1.Win.C1Command.C1DockingTabPage))
        CurrentStep = AddStep(CStr(GetLocalizedText(551448)), StringTable.StringTable.GetMessageText(551484), 2, Nothing)
        AddCollectorToStep(CurrentStep, _staffSelection, DockStyle.Fill)
        AddHandler ReportReady, AddressOf ClearZeroValues
    End Sub

    Public Sub LoadStaff()
        ' Sites are copied only when the control's default member, called with False, returns
        ' True.
        If CType(GetStaffSelectionControl(_staffSelection), uctGroupCheck)(False) Then
            _staffSelection.SiteList = _siteListSelection.SelectedSitesGarviDexList
        End If
    End Sub

End Class
End Namespace
