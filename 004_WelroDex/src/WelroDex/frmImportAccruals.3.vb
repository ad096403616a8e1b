Namespace WelroDex
Partial Public Class frmImportAccruals
    Inherits System.Windows.Forms.Form

    Protected WithEvents grpFileDetails As System.Windows.Forms.GroupBox
    Protected WithEvents Panel1 As System.Windows.Forms.Panel
    Protected WithEvents pnlDiags As System.Windows.Forms.Panel
    Protected WithEvents grdstats As C1.Win.C1FlexGrid.C1FlexGrid
    Protected WithEvents chkHideUnticked As System.Windows.Forms.CheckBox

#Region "Class Variables"

    Private ImportFileName As String = ""
    Protected miSiteIndex As Integer = -1
    Protected msSiteName As String = ""
    Private IsSiteLocked As Boolean = False
    Protected MultiSiteImport As Boolean = False
    Private PendingSiteCount As Integer = 0
    Private RowIndex As Integer = 0
    Private FieldCount As Integer = 0
    Private ErrorCount As Integer = 0
    Private ImportMode As Integer = 1
    Private ImportStage As Integer = 2
    Private ValidationStage As Integer = 3
    Private ButtonStage As Integer = 4
    Private LoadStage As Integer = 5

    Private SiteInfos As New List(Of clImportAccruals.clsSiteInfo)

#End Region

    ''' <summary>
    ''' builds the list of sites to import when none has been selected
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub BuildSiteList()

        ' The list is built only when it is Nothing. A list the caller already supplied is kept as
        ' is, even if it is empty.
        If SiteListForMultipleSites Is Nothing Then

            SiteListForMultipleSites = New List(Of frmSelectSite.clSite)

            Dim listOFsite As New List(Of String)

            With _globalSettings

                If _garviDexSettings.PayrollFormat = enmPayrollFormat.MICROPAY_MERIDIAN Then

                    For i As Integer = 0 To _garviDexSettings.Sites.Count - 1
                        ' MERIDIAN takes every site regardless of batch. The index stored is the
                        ' site's position in Sites.
                        SiteListForMultipleSites.Add(New frmSelectSite.clSite(_garviDexSettings.Sites(i).FullSiteName, i, _garviDexSettings.Sites(i).SiteName))
                    Next

                Else

                    ' get the sites for each batch
                    For Each oBatch As clsGenericAccrImport.clsFileMapping In .ListOF_CustomAccrualImportLayout

                        Dim sBatch As String = oBatch.PayGroupBatch

                        listOFsite = GetSiteNamesForBatch(_garviDexSettings, sBatch)

                        For Each sSiteName As String In listOFsite
                            ' A site name returned by more than one batch is added once per batch.
                            ' Duplicate site codes are collapsed later in BuildSiteImports.
                            For i As Integer = 0 To _garviDexSettings.Sites.Count - 1
                                If _garviDexSettings.Sites(i).SiteName = sSiteName Then

                                    ' AndAlso means SyncSites is never called for TABS, so every
                                    ' matched TABS site is added. For other formats, a True result
                                    ' from SyncSites leaves the site out.
                                    If _garviDexSettings.PayrollFormat <> enmPayrollFormat.TABS AndAlso Global.SiteSync.SyncHelpers.SyncSites(ParentForm, sSiteName, True) Then
                                        Continue For
                                    End If

                                    ' VALID SITE SO ADD TO SELECTED SITE LIST
                                    SiteListForMultipleSites.Add(New frmSelectSite.clSite(_garviDexSettings.Sites(i).FullSiteName, i, _garviDexSettings.Sites(i).SiteName))

                                End If
                            Next
                        Next

                    Next

                End If

            End With

        End If

    End Sub

    ''' <summary>
    ''' returns a list of sites in a batch
    ''' </summary>
    ''' <param name="GarvidexSettings"></param>
    ''' <param name="Batch"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetSiteNamesForBatch(ByVal GarvidexSettings As clGarviDexSettings, ByVal Batch As String) As List(Of String)

        Dim rslt As New List(Of String)

        With GarvidexSettings.Sites
            For i As Integer = 0 To .Count - 1

                Dim iSite As Integer = i

                ' if the site is a separate payroll run from a main site
                ' we need to find the main site to check the batch code 

                If Not .Item(i).SeparatePayrollForMainSite = "" Then
                    ' A separate payroll site is matched by its main site's batch, but the name
                    ' added is still the separate site's own name. If the main site is not found
                    ' (-1), the site's own batch is used.
                    iSite = .IndexOf(.Item(i).SeparatePayrollForMainSite)
                    If iSite < 0 Then iSite = i
                End If

                If .Item(iSite).PayGroupBatch = Batch Then
                    If rslt.Contains(.Item(i).SiteName) = False Then
                        rslt.Add(.Item(i).SiteName)
                    End If
                End If

            Next
        End With

        GetSiteNamesForBatch = rslt

    End Function

    ''' <summary>
    ''' builds the pay groups and site folders for the selected sites and
    ''' creates the list of imports
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub BuildSiteImports()

        Dim PayGroupsBySubFolder As New SortedList(Of String, clGroups.clPayGroup)

        ' one pay group for each pay group batch
        For i As Integer = 0 To _garviDexSettings.Sites.Count - 1

            Dim oSite As clGarviDexSettings.clSite = _garviDexSettings.Sites(i)

            Dim PayGroupBatch As String = oSite.PayGroupBatch

            ' separate payrolls for a main site are skipped
            If Not (oSite.SeparatePayrollForMainSite = "") Then
                ' Only main sites create a pay group entry. Separate payroll sites are matched to
                ' their main site's batch in GetSiteNamesForBatch.
                Continue For
            End If

            ' The first main site seen for a batch decides that batch's pay group. Later sites in
            ' the same batch reuse it.
            If PayGroupsBySubFolder.ContainsKey(PayGroupBatch) = False Then

                ' The central read for this batch runs only on the bureau location and only with
                ' pay group batches or MYOBBySite. It runs before GetPayGroupAt, which takes the
                ' pay group in effect at the current time.
                If _garviDexSettings.CentralisedPayrollBureau = True Then
                    If _garviDexSettings.ThisLocationIsPayrollBureau = True Then
                        If _garviDexSettings.UsePayGroupBatches = True OrElse _garviDexSettings.MYOBBySite = True Then
                            _comodSerialise.CentralisedReadPayGroups(PayGroupBatch)
                        End If
                    End If
                End If

                Dim oPayGroup As clGroups.clPayGroup = _comodFiles.Groups.GetPayGroupAt(Now)

                PayGroupsBySubFolder.Add(PayGroupBatch, oPayGroup)

            End If

        Next

        Dim oAiThread As New clImportAccruals

        Dim SiteName2SiteSubFolderName As New SortedList(Of String, String)

        Select Case _garviDexSettings.PayrollFormat

            Case enmPayrollFormat.MICROPAY_MERIDIAN, enmPayrollFormat.TABS

                For i As Integer = 0 To _comodFiles.GlobalSettings.StoreMapping.Count - 1
                    With _comodFiles.GlobalSettings.StoreMapping(i)

                        Dim sSiteName As String = .SiteName

                        ' When a site has several store mappings, the first one wins.
                        If SiteName2SiteSubFolderName.ContainsKey(sSiteName) = False Then

                            Dim sSubFolder As String = .MeridianLocation

                            If .Prefix <> "" Then
                                ' The prefix is joined with no separator. For example, location
                                ' "A" with prefix "B" gives "AB".
                                sSubFolder = sSubFolder & "" & .Prefix
                            End If

                            SiteName2SiteSubFolderName.Add(sSiteName, sSubFolder)

                        End If

                    End With
                Next

            ' ASCENDER maps each site to a company file rather than a folder. Any other format
            ' leaves the map empty.
            Case enmPayrollFormat.ASCENDER

                For i As Integer = 0 To _comodFiles.GlobalSettings.MYOB.CompanyFiles.Count - 1
                    With _comodFiles.GlobalSettings.MYOB.CompanyFiles(i)

                        Dim sSiteName As String = .SiteName

                        If SiteName2SiteSubFolderName.ContainsKey(sSiteName) = False Then

                            Dim sCompanyFile As String = .CompanyFile

                            SiteName2SiteSubFolderName.Add(sSiteName, sCompanyFile)

                        End If

                    End With
                Next

        End Select

        ' one entry for each selected site code
        Dim SiteCodes As New List(Of String)

        ' This needs SiteListForMultipleSites to be set, either by BuildSiteList or by the caller.
        For i As Integer = 0 To SiteListForMultipleSites.Count - 1

            Dim sSiteCode As String = SiteListForMultipleSites(i).SiteCode

            If SiteCodes.Contains(sSiteCode) = False Then
                SiteCodes.Add(sSiteCode)
            End If

        Next

        ' This replaces any previous import list.
        _multiSiteImports = oAiThread.PopulateSiteImportList(SiteCodes, _garviDexSettings, PayGroupsBySubFolder, SiteName2SiteSubFolderName)

    End Sub

    ''' <summary>
    ''' default constructor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Constructor used when the caller supplies the settings
    ''' </summary>
    ''' <param name="RunningParallel"></param>
    ''' <param name="GarvidexSettings"></param>
    ''' <param name="Mappings"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal RunningParallel As Boolean, ByVal GarvidexSettings As clGarviDexSettings, ByVal Mappings As clGlobalSettings)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        IsSiteLocked = RunningParallel

        ' BuildSiteList and BuildSiteImports read these fields. The parameterless constructor
        ' leaves them Nothing.
        _garviDexSettings = GarvidexSettings
        _globalSettings = Mappings

    End Sub

    ''' <summary>
    ''' Constructor for the import of one site's accruals: the site index and name are fixed.
    ''' </summary>
    Public Sub New(ByVal RunningParallel As Boolean, ByVal GarvidexSettings As clGarviDexSettings, ByVal Mappings As clGlobalSettings, ByVal SiteIndex As Integer, ByVal SiteName As String)
        Me.New(RunningParallel, GarvidexSettings, Mappings)
        miSiteIndex = SiteIndex
        msSiteName = SiteName
    End Sub

End Class
End Namespace
