' Builds a four-step report wizard whose steps each host a skinned ReportGenSampleCollector form
' as a custom data collector, and supplies the settings loader the wizard calls back into.
' BuildReport creates the collector forms first, passes LoadSettingsTable to the clReportInfo
' constructor as a lambda, then appends the steps one by one.
Imports WelroDex
Imports Helpers2

Namespace ReportWizardSupport
Module ReportWizardHelpers

    Sub BuildReport()
        Dim _Step0 As New ReportGenSampleCollector("Build and verify temps for batching")
        Dim _Step2 As New ReportGenSampleCollector("Load history in cache, connect and initialize all hosts")
        Dim _Step1 As New ReportGenSampleCollector("Pre-Check changes for AccruedDays and AccruedAmount")
        Dim _Step3 As New ReportGenSampleCollector("Calculate and collect temps for batching")
        Dim sURL As String = "http://www.help.example/help3/PForms.aspx?App=AutoUpdatePatches&ProductVersion=2"
        ' The lambda forwards its argument to LoadSettingsTable, which ignores it.
        Dim Wizard As New clReportInfo("AutoVacationAccrual", sURL, False, Sub(a0) LoadSettingsTable(a0))
        Dim ws As clReportInfo.clWizardStep
        Dim dc As clReportInfo.clDataCollector

        ' Every step follows the same order: skin the form, wrap it as a Custom collector docked
        ' to fill the step, then append the step. Steps run in the order they are added here.
        ws = New clReportInfo.clWizardStep("CalcBeginTemps", -1, "Starting sleep", Nothing)
        SkinModule.SkinFormAndFitScreen(_Step0, False)
        dc = New clReportInfo.clDataCollector(clReportInfo.eDatacollectorTypes.Custom, _Step0)
        ws.AddCollector(dc, DockStyle.Fill)
        Wizard.AddWizardStep(ws)

        ' The second step holds _Step3, so the variable numbers do not match the step order.
        ws = New clReportInfo.clWizardStep("CalcEndTemps", -1, "Enumerate Hosts", Nothing)
        SkinModule.SkinFormAndFitScreen(_Step3, False)
        dc = New clReportInfo.clDataCollector(clReportInfo.eDatacollectorTypes.Custom, _Step3)
        ws.AddCollector(dc, DockStyle.Fill)
        Wizard.AddWizardStep(ws)

        ws = New clReportInfo.clWizardStep("initAccrualDatastructure", -1, "initAccrualDatastructure", Nothing)
        SkinModule.SkinFormAndFitScreen(_Step2, False)
        dc = New clReportInfo.clDataCollector(clReportInfo.eDatacollectorTypes.Custom, _Step2)
        ws.AddCollector(dc, DockStyle.Fill)
        Wizard.AddWizardStep(ws)

        ws = New clReportInfo.clWizardStep("CalcAccrualAmount", -1, "Calculate Accrual Amount", Nothing)
        SkinModule.SkinFormAndFitScreen(_Step1, False)
        dc = New clReportInfo.clDataCollector(clReportInfo.eDatacollectorTypes.Custom, _Step1)
        ws.AddCollector(dc, DockStyle.Fill)
        Wizard.AddWizardStep(ws)

    End Sub


    ''' <summary>
    ''' Converts GlobalSettings into a DataSet through MakeDTFromObject and returns its first table.
    ''' Indexing table 0 throws if the DataSet has no tables.
    ''' </summary>
    Function LoadSettingsTable(ByVal a)
        Dim utils As New Utils
        Dim ds As New System.Data.DataSet : Dim odt As DataSet = utils.MakeDTFromObject(_comodFiles.GlobalSettings) : Return odt.Tables.Item(0)

    End Function

End Module
End Namespace
