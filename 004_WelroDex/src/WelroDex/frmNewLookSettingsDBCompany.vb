' Builds a company settings dialog. The constructor swaps each designer control for its new-look
' counterpart, then fills the form from the passed settings while a waiting overlay covers it.
' Finally it adjusts the layout for the MYOB Advanced and Viewpoint payroll formats. The custom
' title bar follows the form's Text through the TextChanged handler.
Imports WelroDex.modEnums
Imports WelroDex.MYOB._CompanyFileList

Namespace WelroDex
Public Class frmNewLookSettingsDBCompany

    Public Sub New(Store As String, RunningParallel As Boolean, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, FileName As String, JobNumber As String, URL As String, authStoreID As String, authSecret As String, ReckonLinkedText As String, MYOBCloudDBList As List(Of Item), UsingServerEdition As Boolean, SiteName As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Each call passes the designer control first and its new-look replacement second; all
        ' swaps finish before Initialise is called below.
        AppSettings.ControlHelpers.ReplaceControl(pnlMYOBCloud, nlpMYOBCloud)
        AppSettings.ControlHelpers.ReplaceControl(cboCloudFile, ncoCloudFile)
        AppSettings.ControlHelpers.ReplaceControl(pnlFileLocation, nlpFileLocation)
        AppSettings.ControlHelpers.ReplaceControl(lblTitle, nlbTitle)
        AppSettings.ControlHelpers.ReplaceControl(btnCoFile, nbtCoFile)
        AppSettings.ControlHelpers.ReplaceControl(lblCoFile, nlbCoFile)
        AppSettings.ControlHelpers.ReplaceControl(txtLocation, ntbLocation)
        AppSettings.ControlHelpers.ReplaceControl(pnlTaldeTec, nlpTaldetec)
        AppSettings.ControlHelpers.ReplaceControl(lblTaldetecCoNo, nlbTaldetecCoNo)
        AppSettings.ControlHelpers.ReplaceControl(txtTaldetecCoNo, ntbTaldetecCoNo)
        AppSettings.ControlHelpers.ReplaceControl(chkJobNumber, nckJobNumber)
        AppSettings.ControlHelpers.ReplaceControl(txtJobNumber, ntbJobNumber)
        AppSettings.ControlHelpers.ReplaceControl(cbTrackingCats, ncoTrackingCats)
        AppSettings.ControlHelpers.ReplaceControl(btnXeroSingleAuth, nbtXeroSingleAuth)
        AppSettings.ControlHelpers.ReplaceControl(pnlMYOBAdvanced, nlpnlMYOBAdvanced)
        AppSettings.ControlHelpers.ReplaceControl(lblCompanyURL, nlblAPIURL)
        AppSettings.ControlHelpers.ReplaceControl(txtCompanyURL, nltbAPIURL)
        AppSettings.ControlHelpers.ReplaceControl(lblAuthStoreID, nlblClientID)
        AppSettings.ControlHelpers.ReplaceControl(txtAuthStoreID, nltbClientID)
        AppSettings.ControlHelpers.ReplaceControl(lblAuthSecret, nlblClientSecret)
        AppSettings.ControlHelpers.ReplaceControl(txtAuthSecret, nltbClientSecret)
        AppSettings.ControlHelpers.ReplaceControl(btnOK, nbtDone)
        AppSettings.ControlHelpers.ReplaceControl(btnCancel, nbtCancel)

        ' The title is set directly on the title bar here; later changes to the form's Text reach
        ' it through the TextChanged handler.
        NewTitleBar1.Text = "Company"

        ' The Using block disposes the overlay whether Initialise returns or throws, so the form
        ' is not left covered.
        Using New AppSettings.ControlHelpers.WaitingOverlay(Me)
            Initialise(RunningParallel, PayrollFormat, Mappings, Store, FileName, JobNumber, URL, authStoreID, authSecret, ReckonLinkedText, MYOBCloudDBList, UsingServerEdition, SiteName)
        End Using

        ' Other payroll formats keep the title where the designer placed it.
        Select Case PayrollFormat
            Case enmPayrollFormat.MYOB_ADVANCED_API
                'This is a very hack way of doing this, however it is the simplest route in terms of effort, time and taste.
                nlbTitle.Left = lblCompanyURL.Left
            Case enmPayrollFormat.VIEWPOINT
                'This is a very hack way of doing this, however it is the simplest route in terms of effort, time and taste.
                nlbTitle.Left = lblCompanyURL.Left
                ' Only the Viewpoint format masks the client secret box.
                nltbClientSecret.UsePasswordChar = True
        End Select
    End Sub

    Private Sub frmNewLookSettingsDBCompany_TextChanged(sender As Object, e As EventArgs) Handles Me.TextChanged

        ' Keeps the custom title bar showing the form's current Text.
        NewTitleBar1.Text = Me.Text

    End Sub

End Class
End Namespace
