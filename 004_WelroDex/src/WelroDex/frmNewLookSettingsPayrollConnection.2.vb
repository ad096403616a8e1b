Namespace WelroDex
Partial Class frmNewLookSettingsPayrollConnection
    Inherits frmSettingsDB

    '*TitleBar_Start*
    '*TitleBar_End*

    Private Sub UpdateControlVisibility()
        ' Each panel shows only while the side menu value equals its section text; any other value
        ' hides all three.
        nlpCredentials.Visible = (DirectCast(GetMainSection(Me), ClientControls.ButtonListPanel)(False) = StringTable.StringTable.GetMessageText(937224))
        nlpCompanyFiles.Visible = (DirectCast(GetMainSection(Me), ClientControls.ButtonListPanel)(False) = ConnectionStateStore.ResourceText)
        nlpOptions.Visible = (DirectCast(GetMainSection(Me), ClientControls.ButtonListPanel)(False) = StringTable.StringTable.GetMessageText(289208))
    End Sub
    ''' <summary>
    ''' The caption of the company-files section for the payroll format on show; it names that
    ''' section in the section strip and picks its panel.
    ''' </summary>
    Private NotInheritable Class ConnectionStateStore
        Friend Shared ResourceText As String = ""
    End Class

End Class
End Namespace
