' Prepares the accrual import form. LoadMultiSiteCombos fills the data-format combo for a
' multi-site import, and the Load handler reads staff, pay groups and accrual balances for a
' single site. The combo is bound to name/format pairs, so its selected value is an
' enmPayrollFormat. A custom-layout entry carries the payroll format multiplied by 1000, which
' sets it apart from the built-in profile. Both routines close the form when they cannot go on:
' when there is no format to offer, or when a staff or balance read fails.
Imports System.Security.Cryptography
Imports System.Web
Imports System.Xml.Serialization
Imports Renci.SshNet
Imports C1.C1Zip
Imports C1.Win.C1FlexGrid
Imports ObsaTo.Core
Imports System.ServiceModel

Namespace WelroDex
Partial Public Class frmImportAccruals
  Inherits System.Windows.Forms.Form


  Public Sub LoadMultiSiteCombos()

    Dim iCount As Integer
    Dim liPayrollFormats As List(Of KeyValuePair(Of String, enmPayrollFormat))
    Dim kvpPayrollFormats As KeyValuePair(Of String, enmPayrollFormat)
    Dim sProfileName As String
    Dim sPayGroupBatchID As String

    cboDataFormat.DataSource = Nothing
    cboDataFormat.Items.Clear()
    _garviDexSettings.PayrollFormat.ToString()

    Dim bHasFileMapping As Boolean = False
    Me.btnDefineImportFormat.Visible = False

    Dim oFileMapping As clsGenericAccrImport.clsFileMapping = Nothing
    ' Scans the multi-site imports in order and stops at the first pay group batch ID that has an
    ' accrual mapping for the current payroll format. With no imports, or no match, the mapping
    ' stays Nothing and no custom entry is offered.
    If _multiSiteImports.Count > 0 Then
      sPayGroupBatchID = _multiSiteImports.Values(0).PayGroupBatchID
      For iCount = 0 To _multiSiteImports.Values.Count - 1
        sPayGroupBatchID = _multiSiteImports.Values(iCount).PayGroupBatchID
        oFileMapping = Helpers.ImportHelpers.LookupAccrualMapping(_garviDexSettings.PayrollFormat, sPayGroupBatchID)
        If oFileMapping IsNot Nothing Then Exit For
      Next
    End If
    bHasFileMapping = oFileMapping IsNot Nothing

    liPayrollFormats = New List(Of KeyValuePair(Of String, enmPayrollFormat))
    sProfileName = ""

    Dim payrollFormat As enmPayrollFormat = _garviDexSettings.PayrollFormat
    ' Only these formats get a built-in profile entry. Any other format leaves sProfileName empty,
    ' so nothing is added here.
    Select Case payrollFormat

      Case enmPayrollFormat.KEYPAY,
           enmPayrollFormat.KEYPAY_TIMES
        sProfileName = StringResources2.StringTable.GetMessageText(333084)

      Case enmPayrollFormat.HR3
        sProfileName = StringResources2.StringTable.GetMessageText(142402)

      Case enmPayrollFormat.ASCENDER
        sProfileName = StringResources2.StringTable.GetMessageText(133298)

      Case enmPayrollFormat.IPAYROLL
        sProfileName = GetResourceString(144984)

      Case enmPayrollFormat.MICROPAY_MERIDIAN,
           enmPayrollFormat.MICROPAY_DALSALIO
        sProfileName = GetResourceString(333116)

      Case enmPayrollFormat.XERO_API,
           enmPayrollFormat.XERO_WEB_AUTH_ONCE
        sProfileName = GetResourceString(333072)

      Case enmPayrollFormat.MYOB,
           enmPayrollFormat.MYOB_CLOUD,
           enmPayrollFormat.MYOB_WEB_AUTH_ONCE,
           enmPayrollFormat.MYOB_ADVANCED_API
        sProfileName = StringResources2.StringTable.GetMessageText(149172)

      Case enmPayrollFormat.RECKON_ONE
        sProfileName = GetResourceString(333100)

    End Select

    If sProfileName <> "" Then
      kvpPayrollFormats = New KeyValuePair(Of String, enmPayrollFormat)(sProfileName, _garviDexSettings.PayrollFormat)
      liPayrollFormats.Add(kvpPayrollFormats)
    End If

    ' The custom entry needs both at least one custom layout and a found mapping. Its value is the
    ' format times 1000, so format value 7 becomes 7000. The define-format button and the file
    ' details group are shown only in this case.
    If _globalSettings.ListOF_CustomAccrualImportLayout.Count > 0 AndAlso bHasFileMapping Then
      sProfileName = oFileMapping.ProfileName & StringResources2.StringTable.GetMessageText(333154)
      kvpPayrollFormats = New KeyValuePair(Of String, enmPayrollFormat)(sProfileName, CType(_garviDexSettings.PayrollFormat * 1000, enmPayrollFormat))
      liPayrollFormats.Add(kvpPayrollFormats)
      Me.btnDefineImportFormat.Visible = True
      grpFileDetails.Visible = True
    End If

    ' DataSource is cleared before the members are set and the list is bound, so Key becomes the
    ' shown text and Value becomes the selected format.
    With cboDataFormat
      .DataSource = Nothing
      .DisplayMember = "Key"
      .ValueMember = "Value"
      .DataSource = liPayrollFormats
    End With

    ' An empty list means neither a built-in nor a custom profile applies. The user is told, and
    ' the form closes rather than showing a wizard with no format.
    If cboDataFormat.Items.Count <> 0 Then
      cboDataFormat.SelectedIndex = 0
      UpdateNextButtonState()
    Else
      MessageDialogs.MessageBoxCompat.ShowMessage(Me, GetResourceString(333186), MsgBoxStyle.OkOnly, Nothing)
      Close()
    End If

  End Sub

  Private Sub frmImportAccruals_Load(sender As System.Object, e As System.EventArgs)

    Dim oStaffList As StaffList
    Dim oAccrualStaffList As StaffList
    Dim sSiteName As String
    Dim sSeparatePayrollSite As String
    Dim iSite As Integer
    Dim iStaff As Integer

    If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then Exit Sub

    Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)

    ' Multi-site imports and ASCENDER skip reading staff, pay groups and balances, so _staffList
    ' keeps whatever it already holds.
    If Not MultiSiteImport AndAlso _garviDexSettings.PayrollFormat <> enmPayrollFormat.ASCENDER Then

      oStaffList = New StaffList()
      Dim oOtherStaffList As StaffList = Nothing
      Dim bStaffFlag As Boolean = False
      If Not _comodSerialise.ReadStaff(Me, _comodMain.gbUsingSiteLevelDepartments, False, _garviDexSettings.Sites(miSiteIndex).SiteName, _staffList, oOtherStaffList, oStaffList, False, False, bStaffFlag, False, True, False, True, Nothing, False) Then
        Close()
        Exit Sub
      End If
      _staffList = ConvertStaffListForPrinting(oStaffList)

      ' When another site runs this site's payroll, that site's pay group batch is read instead.
      ' If no site has that name, no groups are read and mpayUse is unchanged. The final read with
      ' an empty batch runs only after mpayUse has been taken.
      If _garviDexSettings.UsePayGroupBatches Then
        sSeparatePayrollSite = _garviDexSettings.Sites(miSiteIndex).SeparatePayrollForMainSite
        If sSeparatePayrollSite = "" Then
          _comodSerialise.CentralisedReadPayGroups(_garviDexSettings.Sites(miSiteIndex).PayGroupBatch)
          mpayUse = GetGroupAtDate(_comodFiles.Groups, Now)
        Else
          For iSite = 0 To _garviDexSettings.Sites.Count - 1
            If _garviDexSettings.Sites(iSite).SiteName = sSeparatePayrollSite Then
              _comodSerialise.CentralisedReadPayGroups(_garviDexSettings.Sites(iSite).PayGroupBatch)
              mpayUse = GetGroupAtDate(_comodFiles.Groups, GetCurrentDateTime())
              Exit For
            End If
          Next
        End If
        _comodSerialise.CentralisedReadPayGroups("")
      End If

      oAccrualStaffList = Nothing
      ' Uses the session username instead of the site name when the site name equals resource
      ' string 25274.
      sSiteName = If(_garviDexSettings.Sites(miSiteIndex).SiteName <> GetResourceString(25274), _garviDexSettings.Sites(miSiteIndex).SiteName, Cloud.Session.modSession.Username)

      ' At a centralised payroll bureau, balances are read under the separate payroll site's name.
      ' This happens only when that site is found in the site list.
      If _garviDexSettings.CentralisedPayrollBureau AndAlso
         _garviDexSettings.ThisLocationIsPayrollBureau AndAlso
         _garviDexSettings.Sites(miSiteIndex).SeparatePayrollForMainSite <> "" AndAlso
         GetSiteIndex(_garviDexSettings.Sites, _garviDexSettings.Sites(miSiteIndex).SeparatePayrollForMainSite) <> -1 Then
        sSiteName = _garviDexSettings.Sites(miSiteIndex).SeparatePayrollForMainSite
      End If

      If Not AccrualUtilsv2_0.modAPIAccrualv2_0.GetAccrualBalancesAtEndDateOfLastTSProcessedAndStaffAndGarviDexSettings(Me, sSiteName, _siteAccrualBalances, _accrualDate, oAccrualStaffList, Nothing, True, False) Then
        Me.Close()
        Exit Sub
      End If
      ' Replaces the staff list read above with the list returned alongside the accrual balances.
      _staffList = ConvertStaffListForPrinting(oAccrualStaffList)

    End If

    ' For a locked site, each staff member's external payroll code is overwritten with their
    ' parallel payroll code.
    If IsSiteLocked Then
      For iStaff = 0 To _staffList.Count - 1
        _staffList(iStaff).ExternalPayrollCode = _staffList(iStaff).ParallelPayrollCode
      Next
    End If

    ' Places the first wizard panel exactly over the second, so both pages appear at the same size
    ' and position.
    pnlWizardOne.Size = pnlWizardTwo.Size
    pnlWizardOne.Location = pnlWizardTwo.Location

  End Sub

End Class
End Namespace
