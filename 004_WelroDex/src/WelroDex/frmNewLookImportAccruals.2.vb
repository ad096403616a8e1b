' Gives the accruals import wizard a themed look by swapping each standard control inherited from
' the base form for a themed counterpart held in a field of this class. BuildLayout works pair by
' pair. Buttons, check boxes, the combo, panels, the group box, label, text box and progress bar
' go through ReplaceControl. The two grids have their settings copied across instead. After each
' call both fields are reassigned from the locals, so whatever the helper leaves in its arguments
' is what the form keeps.
Namespace WelroDex
Partial Class frmNewLookImportAccruals
    Inherits WelroDex.frmImportAccruals

    ''' <summary>
    ''' Themed panel that takes the place of pnlWizardOne, the first wizard step, when BuildLayout
    ''' runs.
    ''' </summary>
    Protected WithEvents nlpnlFormat As System.Windows.Forms.Panel

    Private Sub BuildLayout()
        ' control1 and control2 are reused scratch variables whose roles alternate from pair to
        ' pair, but in every call the inherited control is passed first and the themed one second.
        Dim control1 As Control
        Dim control2 As Control
        Dim oldGrid As uctGrid
        Dim oldStatsGrid As C1.Win.C1FlexGrid.C1FlexGrid
        Dim themedStatsGrid As NewFlexGrid
        Dim convertedGrid As NewuctGrid

        control1 = btnNextStep
        control2 = nbtNext
        AppSettings.ControlHelpers.ReplaceControl(control1, control2)
        ' Casting back to the specific types lets the typed fields be reassigned; if the helper
        ' left a control of another type in an argument, CType would throw InvalidCastException
        ' here.
        nbtNext = CType(control2, NewButton)
        btnNextStep = CType(control1, Button)

        control2 = btnPreviousStep
        control1 = nbtPrevious
        AppSettings.ControlHelpers.ReplaceControl(control2, control1)
        nbtPrevious = CType(control1, NewButton)
        btnPreviousStep = CType(control2, Button)

        control1 = btnCancelWizard
        control2 = nbtCancel
        AppSettings.ControlHelpers.ReplaceControl(control1, control2)
        nbtCancel = CType(control2, NewButton)
        btnCancelWizard = CType(control1, Button)

        ' Grids are not swapped as controls. CopyUctGridSettings carries the old grid's settings
        ' onto nlGridConverted, and both fields are written back afterwards in the same way.
        oldGrid = UctGridConvertedData
        convertedGrid = nlGridConverted
        AppSettings.ControlHelpers.CopyUctGridSettings(oldGrid, convertedGrid, True)
        nlGridConverted = convertedGrid
        UctGridConvertedData = oldGrid

        control2 = chkCheckUncheckAll
        control1 = nlchkCheckAll
        AppSettings.ControlHelpers.ReplaceControl(control2, control1)
        nlchkCheckAll = CType(control1, NewCheckBox)
        chkCheckUncheckAll = CType(control2, CheckBox)

        control1 = cboDataFormat
        control2 = nlcboFormat
        AppSettings.ControlHelpers.ReplaceControl(control1, control2)
        nlcboFormat = CType(control2, NewCombo)
        cboDataFormat = CType(control1, ComboBox)

        control2 = pnlWizardOne
        control1 = nlpnlFormat
        AppSettings.ControlHelpers.ReplaceControl(control2, control1)
        nlpnlFormat = CType(control1, Panel)
        pnlWizardOne = CType(control2, Panel)

        control1 = pnlWizardTwo
        control2 = nlpnlImport
        AppSettings.ControlHelpers.ReplaceControl(control1, control2)
        nlpnlImport = CType(control2, Panel)
        pnlWizardTwo = CType(control1, Panel)

        control2 = grpFileDetails
        control1 = nlgrpFileDetails
        AppSettings.ControlHelpers.ReplaceControl(control2, control1)
        nlgrpFileDetails = CType(control1, GroupBox)
        grpFileDetails = CType(control2, GroupBox)

        control1 = lblFileToImport
        control2 = nllblFormat
        AppSettings.ControlHelpers.ReplaceControl(control1, control2)
        nllblFormat = CType(control2, NewLabel)
        lblFileToImport = CType(control1, Label)

        control2 = txtFileToImport
        control1 = nltxtSelectFile
        AppSettings.ControlHelpers.ReplaceControl(control2, control1)
        nltxtSelectFile = CType(control1, NewTextBox)
        txtFileToImport = CType(control2, TextBox)

        control1 = btnFileToImportBrowse
        control2 = nlbtnImport
        AppSettings.ControlHelpers.ReplaceControl(control1, control2)
        nlbtnImport = CType(control2, NewButton)
        btnFileToImportBrowse = CType(control1, Button)

        control2 = pbrXero
        control1 = nlProgress
        AppSettings.ControlHelpers.ReplaceControl(control2, control1)
        nlProgress = CType(control1, NewProgressBar)
        pbrXero = CType(control2, ProgressBar)

        ' The stats grid follows the same copy pattern through the FlexGrid variant of the helper.
        oldStatsGrid = grdstats
        themedStatsGrid = nlgrdStats
        AppSettings.ControlHelpers.CopyFlexGridSettings(oldStatsGrid, themedStatsGrid, True)
        nlgrdStats = themedStatsGrid
        grdstats = oldStatsGrid

        control1 = chkHideUnticked
        control2 = nlchkShowImportRowsOnly
        AppSettings.ControlHelpers.ReplaceControl(control1, control2)
        nlchkShowImportRowsOnly = CType(control2, NewCheckBox)
        chkHideUnticked = CType(control1, CheckBox)

        control2 = btnDefineImportFormat
        control1 = nlbtnDefineImportFormat
        AppSettings.ControlHelpers.ReplaceControl(control2, control1)
        nlbtnDefineImportFormat = CType(control1, NewButton)
        btnDefineImportFormat = CType(control2, Button)

        ' Set only after the grid settings have been copied, so the flag lands on the grid the
        ' form finally holds in nlGridConverted.
        nlGridConverted.OverRideNewLookColors = True
    End Sub
End Class
End Namespace
