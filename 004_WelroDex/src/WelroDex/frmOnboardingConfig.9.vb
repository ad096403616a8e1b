' Keeps the form's custom prompt sections in step with its controls. The section checkbox and the
' column spinner write into the `_promptSections` entry keyed by the combo's selected value. They
' then rebuild the prompts grid from that collection so that it shows the change. The payroll
' checkbox only toggles whether its email panel can be used.
Imports C1.Win.C1Command
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Partial Public Class frmOnboardingConfig
    Inherits System.Windows.Forms.Form

#Region "Constant | Enumerators | Poco | Dtos"


#End Region

#Region "Variables"

#End Region

#Region "Properties"


#End Region

#Region "Construction"


#End Region

#Region "Events - Delegates"

    ' left out of the build: nothing calls or joins it, and UserPromptSections.Load stands nowhere.
#If False Then
    Private Sub HandleFormLoad(sender As Object, e As EventArgs)
        _promptSections.Load(cmbCustomPromptSections.SelectedValue)
        LoadSectionDropDown("")
        If cmbCustomPromptSections.Items.Count > 0 Then
            cmbCustomPromptSections.SelectedIndex = 0
        End If
        LoadPromptsGrid(_promptSections)
        pnlpromptbuttons.Enabled = False
        btnDeleteSection.Enabled = cmbCustomPromptSections.Items.Count > 0
    End Sub
#End If

    Private Sub HandlePromptSectionChanged(sender As Object, e As EventArgs)
        ' With no sections in the combo there is no selected key, so the handler returns before
        ' indexing `_promptSections`.
        If cmbCustomPromptSections.Items.Count = 0 Then
            Return
        End If
        _promptSections.Item(CStr(cmbCustomPromptSections.SelectedValue)).SectionEnabled = chkSectionEnabled.Checked
        LoadPromptsGrid(_promptSections)
    End Sub

    Private Sub HandleSectionColumnsChanged(sender As Object, e As EventArgs)
        If cmbCustomPromptSections.Items.Count = 0 Then
            Return
        End If
        ' `CInt` rounds the spinner's `Decimal` value with banker's rounding before storing it,
        ' e.g. 2.5 becomes 2.
        _promptSections.Item(CStr(cmbCustomPromptSections.SelectedValue)).SectionColumns = CInt(numUD.Value)
        LoadPromptsGrid(_promptSections)
    End Sub

    Private Sub UpdatePayrollEnabled(sender As Object, e As EventArgs) Handles chkSendPayrollOnoboardedInformation.CheckedChanged
        ' A disabled panel also disables all of its child controls.
        pnlSendEmailToPayroll.Enabled = chkSendPayrollOnoboardedInformation.Checked
    End Sub

#End Region

#Region "Methods"


#End Region

#Region "Methods - Small"



#End Region

End Class
End Namespace
