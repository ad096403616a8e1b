' Builds the accrual import wizard and fills its data format list. The constructor puts the wizard
' on its first panel, stores the settings and parent form, and builds the site lists.
' LoadPayrollFormats reads the format and pay group of the current site (miSiteIndex) and binds
' one or two profiles to cboDataFormat. A custom mapping profile carries the payroll format value
' times 1000. SetUpControls then shows or enables controls from that value, so it must run after
' the combo is bound.
Imports WelroDex.modSharedFunctions
Imports C1.C1Zip
Imports System.IO
Imports WelroDex.modIOFunctions
Imports System.Deployment.Application
Imports WelroDex.src.console.beta
Imports C1.Win.C1Report
Imports WelroDex.frmMakeOpenPayRunBloodyReports.clSmartlyPayEmp
Imports WelroDex.frmDefSmartlyAccruals
Imports WelroDex.clImportAccruals
Imports WelroDex.frmImportAccruals
Imports WelroDex.clGenericAccrImport
Imports WelroDex.clGenericAccrImport.clAccruals
Imports System.Security.Cryptography
Imports System.Web.Script.Serialization
Imports WelroDex.frmDefWageLinkAccruals
Imports WelroDex.frmSendToSmartly
Imports WelroDex.clsLibs.Smartly
Imports WelroDex.clsAccrAPERecord
Imports WelroDex.clImportAccruals.clMultiSiteAccImport
Namespace WelroDex
Partial Public Class frmImportAccruals
    Inherits System.Windows.Forms.Form

#Region "CLASS LEVEL VARIABLES"

    'Pass the GarviDex settings down to this form, whether it has been called from GarviDex or Barracuda:

#End Region

    Public Sub New(ByVal RunningParallel As Boolean,
                   ByVal MultiSiteImport As Boolean,
                   ByVal GarvidexSettings As clGarviDexSettings,
                   ByVal Mappings As clGlobalSettings,
                   ByVal myParent As Form)

        ' This call is required by the designer.
        InitializeComponent()

        ' The wizard always opens on step one; step two stays hidden until the user moves on.
        pnlWizardOne.Visible = True
        pnlWizardTwo.Visible = False

        ' A parallel run locks the form to its site.
        IsSiteLocked = RunningParallel
        Me.MultiSiteImport = MultiSiteImport

        _garviDexSettings = GarvidexSettings
        _globalSettings = Mappings
        ParentForm = myParent

        Try
            BuildSiteList()
            BuildSiteImports()
        Catch ex As Exception
            ' A bare Throw rethrows with the original stack trace, so a failure here aborts
            ' construction in the caller.
            Throw
        End Try
    End Sub

#Region "FORM METHODS"

    Private Sub SetUpControls()

        ' Custom mapping profiles are stored as format times 1000, so a value of 1000 or more
        ' marks one. For example, a format of 3 gives 3000, and the file details group is shown.
        grpFileDetails.Visible = (cboDataFormat.SelectedValue >= 1000)

        grpDelim.Visible = False

        txtOtherDelimitation.Enabled = rdoOtherDelimitation.Checked

        ' Going back only makes sense from the second panel.
        btnPreviousStep.Enabled = pnlWizardTwo.Visible

        ' Next stays disabled until a profile is selected.
        btnNextStep.Enabled = (cboDataFormat.SelectedIndex >= 0)

        _comodSerialise.ReadLocOpts(Me, "", "")

    End Sub

    Private Sub LoadPayrollFormats()
        Dim strCurrentFormatProfile As String
        Dim strDisplayMember As String
        Dim boTest1 As Boolean
        Dim AddItem As System.Collections.Generic.KeyValuePair(Of String, modEnums.enmPayrollFormat)
        Dim ImportProfiles As List(Of KeyValuePair(Of String, modEnums.enmPayrollFormat))
        Dim myPayrollFormat As modEnums.enmPayrollFormat
        Dim RevisedProfileObject As clsGenericAccrImport.clsFileMapping
        Dim myStatePayGroup As String


        ' The DataSource is cleared before Items.Clear because WinForms does not allow editing
        ' Items while the combo is bound.
        cboDataFormat.DataSource = Nothing
        cboDataFormat.Items.Clear()

        ' miSiteIndex must be a valid index into Sites. The site's pay group batch takes part in
        ' the custom mapping lookup.
        myStatePayGroup = _garviDexSettings.Sites(miSiteIndex).PayGroupBatch

        btnDefineImportFormat.Visible = False

        strCurrentFormatProfile = _garviDexSettings.PayrollFormat.ToString

        boTest1 = False

        'Then Read in the column mapping manager file if we've got one: for the selected profile and state (used in the filename):
        RevisedProfileObject = Nothing
        ' Nothing means no custom column mapping exists for this format and pay group.
        RevisedProfileObject = Helpers.ImportHelpers.LookupAccrualMapping(_garviDexSettings.PayrollFormat, myStatePayGroup)
        boTest1 = (RevisedProfileObject IsNot Nothing)

        ImportProfiles = New List(Of KeyValuePair(Of String, modEnums.enmPayrollFormat))

        strDisplayMember = ""

        myPayrollFormat = _garviDexSettings.PayrollFormat

        Select Case myPayrollFormat

            'Baseline Importer: IPayroll CSV:
            Case modEnums.enmPayrollFormat.IPAYROLL

                strDisplayMember = "iPayroll CSV"

            Case modEnums.enmPayrollFormat.MICROPAY_MERIDIAN, modEnums.enmPayrollFormat.MICROPAY_DALSALIO

                strDisplayMember = CStr(GetResourceString(333116))

            Case modEnums.enmPayrollFormat.MYOB, modEnums.enmPayrollFormat.MYOB_CLOUD, modEnums.enmPayrollFormat.MYOB_ADVANCED_API, modEnums.enmPayrollFormat.MYOB_WEB_AUTH_ONCE

                strDisplayMember = CStr(GetResourceString(149172))

            Case modEnums.enmPayrollFormat.QUICKBOOKS, modEnums.enmPayrollFormat.RECKON_HOSTED, modEnums.enmPayrollFormat.RECKON_ONE, modEnums.enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE

                strDisplayMember = CStr(GetResourceString(333100))

            Case modEnums.enmPayrollFormat.XERO_API, modEnums.enmPayrollFormat.XERO_WEB_AUTH_ONCE

                strDisplayMember = CStr(GetResourceString(333072))

            Case modEnums.enmPayrollFormat.KEYPAY, modEnums.enmPayrollFormat.KEYPAY_TIMES

                strDisplayMember = "KeyPay"

            Case modEnums.enmPayrollFormat.ASCENDER

                strDisplayMember = CStr(GetResourceString(133298))

            Case modEnums.enmPayrollFormat.HR3

                strDisplayMember = CStr(GetResourceString(142402))

        End Select

        ' A format not listed in the Select leaves the name empty and gets no baseline entry.
        If strDisplayMember <> "" Then

            AddItem = New System.Collections.Generic.KeyValuePair(Of String, modEnums.enmPayrollFormat)(strDisplayMember, _garviDexSettings.PayrollFormat)

            ImportProfiles.Add(AddItem)

        End If

        'However: Take a peek to see if there are any other profiles:
        If _globalSettings.ListOF_CustomAccrualImportLayout.Count > 0 Then

            ' The custom entry is added only when custom layouts exist and a mapping for this
            ' format and pay group was found.
            If boTest1 Then

                strDisplayMember = RevisedProfileObject.ProfileName & StringTable.StringTable.GetMessageText(333154)

                ' Multiplying by 1000 keeps the custom entry's value apart from the baseline one,
                ' which SetUpControls relies on.
                AddItem = New System.Collections.Generic.KeyValuePair(Of String, modEnums.enmPayrollFormat)(strDisplayMember, CType(_garviDexSettings.PayrollFormat * 1000, modEnums.enmPayrollFormat))

                ImportProfiles.Add(AddItem)

                btnDefineImportFormat.Visible = True

                ' This visibility is temporary: SetUpControls recomputes it from the selected
                ' entry.
                grpFileDetails.Visible = True

            End If

        End If


        With cboDataFormat

            'AND Now... Bloody Binding:
            .DataSource = Nothing
            ' DisplayMember and ValueMember are set before the DataSource, so the binding shows
            ' the Key and returns the Value.
            .DisplayMember = "Key"
            .ValueMember = "Value"
            .DataSource = ImportProfiles

        End With

        If (cboDataFormat.Items.Count <> 0) Then

            ' Index 0 is the baseline entry when one exists, otherwise the custom one. This is
            ' what decides the visibility set by SetUpControls.
            cboDataFormat.SelectedIndex = 0

            SetUpControls()

        Else

            ' With no usable profile, the user is told why and the form closes.
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(333186), MsgBoxStyle.OkOnly, Nothing)

            Me.Close()

        End If
    End Sub

#End Region

End Class
End Namespace
