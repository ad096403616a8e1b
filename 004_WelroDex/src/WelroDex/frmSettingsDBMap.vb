' Lets the user map each payroll column of a pay group, and each accrual, to a category in the
' selected payroll target. The result is kept in the MYOB section of a clGlobalSettings object.
' The constructor, through Initialise, fills the pay group list and decides whether accruals are
' mapped. Shown then runs SetKeyFields, which clones the stored mappings into working lists, sets
' up the grids for the payroll format and selects the first pay group. Each pay group change saves
' the grid into the working lists before rebuilding it. Only OK copies the lists back and, during
' capture, writes them through the API.
Namespace WelroDex
Public Class frmSettingsDBMap

#Region " Dim "

    'Xero...
    Private maCats As List(Of Xero.modXero.clsPayCat) = New List(Of Xero.modXero.clsPayCat)
    ''' <summary>
    ''' Hour types from the same refresh. They are used only to fill the default track combo and to
    ''' turn a stored DefaultJobCode ID back into a name.
    ''' </summary>
    Private maHourTypes As List(Of Xero.modXero.clsPayCat) = New List(Of Xero.modXero.clsPayCat)

    'MYOB...
    Private miPayGroupIndex As Integer = -1
    ''' <summary>
    ''' Working copy of the pay category mappings, cloned in SetKeyFields and copied back only by
    ''' OK, so Cancel leaves mMappings as it was. It is Nothing until SetKeyFields runs.
    ''' </summary>
    Private mMYOBMappings As List(Of clGlobalSettings.MyobSettings.clMapping)
    ''' <summary>
    ''' Set at the end of SetKeyFields. Until then cboPayGroup_SelectedIndexChanged returns at once,
    ''' because the grids and working lists are not yet built.
    ''' </summary>
    Private mbLoaded As Boolean = False
    Protected msBatch As String
    Protected msSiteName As String
    ''' <summary>
    ''' A single instant captured at construction and passed to every Groups.At call in the form.
    ''' </summary>
    Protected mtDate As Date = Now
    Private msCompanyFile As String
    ''' <summary>
    ''' The user ID and password are passed to RefreshTimesheetColumnCodeList. They are set only by
    ''' Initialise, so the accrual-only constructor leaves them unset.
    ''' </summary>
    Private msUserID As String
    Private msPassword As String
    Private mbUsePremier As Boolean
    Private mbUseEnterprise As Boolean
    Private msDriver As String
    Private msPremierConnectType As String
    Private mbXeroManualAuthorization As Boolean
    Private msMYOBUsername As String
    Private msMYOBPassword As String
    Private mbMYOBUseCloud As Boolean
    Private msRemoteIPAddress As String
    'MYOB...
    Protected mbMapAccruals As Boolean = False
    ''' <summary>
    ''' Working copy of the accrual mappings, following the same clone and copy-back rule as
    ''' mMYOBMappings. Entries are keyed by Batch, which holds a batch name, a site name or an empty
    ''' string depending on the mode.
    ''' </summary>
    Private mMYOBAccrualMappings As List(Of clGlobalSettings.MyobSettings.clAccrualMapping) = New List(Of clGlobalSettings.MyobSettings.clAccrualMapping)

    'Enterprise Only....
    Protected OnlyShowAccrualMapping As Boolean = False
    'Check this so that we know which screen context
    Public mRunningParallel As Boolean = False
    ''' <summary>
    ''' Chooses the window title, grid column types and combo lists in SetKeyFields. It is also
    ''' compared with the enum's zero value there and in StoreGridMappings.
    ''' </summary>
    Public mPayrollFormat As modEnums.enmPayrollFormat
    ''' <summary>
    ''' SetKeyFields may create its MYOB section, and btnOK_Click writes the edited mapping lists
    ''' into it.
    ''' </summary>
    Public mMappings As clGlobalSettings 'Pass in and hold at class level....
    ''' <summary>
    ''' Filled by ReadMappingsAPI2_0 in SetKeyFields during capture when not running parallel, and
    ''' written back by OK under the same condition.
    ''' </summary>
    Private GarviDexMappings As ObsaTo.Core.Mappings
    Private ParallelMappings As ObsaTo.Core.Mappings
    ''' <summary>
    ''' The parallel counterparts, read and written under the same capture condition when
    ''' mRunningParallel is set.
    ''' </summary>
    Private GarviDexParallels As ObsaTo.Core.Parallel
    Private ParallelParallels As ObsaTo.Core.Parallel

#End Region

#Region " Constructors "

    ''' <summary>
    ''' Only builds the designer controls and leaves every field at its default, so no pay groups
    ''' are loaded.
    ''' </summary>
    Protected Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Accrual-only variant. It sets OnlyShowAccrualMapping and the batch context but skips
    ''' Initialise, so cboPayGroup stays empty, miPayGroupIndex stays -1 and the connection fields
    ''' stay unset. Load then hides the pay category grid and sets mbMapAccruals from the batch's
    ''' groups.
    ''' </summary>
    Public Sub New(ByVal RunningParallel As Boolean, _
                   ByVal PayrollFormat As modEnums.enmPayrollFormat, _
                   ByVal Mappings As clGlobalSettings, _
                   ByVal Batch As String, _
                   ByVal SiteName As String)
        InitializeComponent()
        ' In the designer nothing past InitializeComponent runs, so the designer gets only the
        ' bare controls.
        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then Exit Sub
        'Enterprise Code...
        OnlyShowAccrualMapping = True
        'end of Enterprise Code

        'Finally....
        Me.msBatch = Batch
        Me.msSiteName = SiteName
        mRunningParallel = RunningParallel
        'Parallel...
        mPayrollFormat = PayrollFormat
        mMappings = Mappings
    End Sub

    ''' <summary>
    ''' Opens the full mapping, with the connection details chosen on the settings screen.
    ''' </summary>
    Public Sub New(ByVal RunningParallel As Boolean,
                   ByVal PayrollFormat As modEnums.enmPayrollFormat,
                   ByVal Mappings As clGlobalSettings,
                   ByVal Batch As String,
                   ByVal SiteName As String,
                   ByVal UsePremier As Boolean,
                   ByVal UseEnterprise As Boolean,
                   ByVal PremierConnectType As String,
                   ByVal Driver As String,
                   ByVal UserID As String,
                   ByVal Password As String,
                   ByVal CompanyFile As String,
                   ByVal XeroManualAuth As Boolean,
                   ByVal MyMYOBUsername As String,
                   ByVal MyMYOBPassword As String,
                   ByVal UseMYOBCloud As Boolean,
                   ByVal RemoteIPAddress As String)
        InitializeComponent()
        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then Exit Sub
        ' Initialise is Protected, so a derived form's constructor can run the same setup.
        Initialise(RunningParallel, PayrollFormat, Mappings, Batch, SiteName, UsePremier, UseEnterprise, PremierConnectType, Driver,
                   UserID, Password, CompanyFile, XeroManualAuth, MyMYOBUsername, MyMYOBPassword, UseMYOBCloud, RemoteIPAddress)
    End Sub

#End Region

#Region " Initialisation "

    ''' <summary>
    ''' Stores the connection and context values, fills cboPayGroup with each pay group not flagged
    ''' NotToPayroll, and sets mbMapAccruals. Each CentralisedReadPayGroups call here is followed
    ''' directly by Groups.At(mtDate), so the group set examined is the one for the batch just read.
    ''' </summary>
    Protected Sub Initialise(
            ByVal RunningParallel As Boolean,
          ByVal PayrollFormat As modEnums.enmPayrollFormat,
          ByVal Mappings As clGlobalSettings,
          ByVal Batch As String,
          ByVal SiteName As String,
          ByVal UsePremier As Boolean,
          ByVal UseEnterprise As Boolean,
          ByVal PremierConnectType As String, _
          ByVal Driver As String, _
          ByVal UserID As String, _
          ByVal Password As String, _
          ByVal CompanyFile As String, _
          ByVal XeroManualAuth As Boolean,
          ByVal MyMYOBUsername As String, _
          ByVal MyMYOBPassword As String, _
          ByVal UseMYOBCloud As Boolean, _
         ByVal RemoteIPAddress As String)

        Dim PayrollGroup As clGroups.clPayGroup
        Dim G As Integer, MaxG As Integer, B As Integer
        Dim Added As List(Of String)
        Dim BatchNames As List(Of String)

        'Finally....
        Me.msBatch = Batch
        Me.msSiteName = SiteName

        msCompanyFile = CompanyFile
        msUserID = UserID
        msPassword = Password
        mbUsePremier = UsePremier
        mbUseEnterprise = UseEnterprise
        msDriver = Driver
        msPremierConnectType = PremierConnectType
        mbXeroManualAuthorization = XeroManualAuth

        msMYOBUsername = MyMYOBUsername
        msMYOBPassword = MyMYOBPassword
        mbMYOBUseCloud = UseMYOBCloud

        'Parallel..
        msRemoteIPAddress = RemoteIPAddress

        mRunningParallel = RunningParallel

        'Parallel...
        mPayrollFormat = PayrollFormat
        mMappings = Mappings

        ' The employee mapping button applies only to the ASCENDER format. Load sets the same
        ' visibility again in accrual-only mode.
        Me.btnEmployeeMappings.Visible = (Me.mPayrollFormat = modEnums.enmPayrollFormat.ASCENDER)

        ' Bureau path, taken only when central payroll is on, this location is the bureau, and
        ' either pay group batches or by-site mapping is in use. Any other setup reads the groups
        ' already held in _comodFiles.
        If _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau AndAlso (_comodFiles.GarviDex.UsePayGroupBatches OrElse _comodFiles.GarviDex.MYOBBySite) Then
            ' Mapping per batch or per site needs only this batch's groups, and mbMapAccruals
            ' follows that one group set.
            If _comodFiles.GarviDex.MYOBByBatch OrElse _comodFiles.GarviDex.MYOBBySite Then
                'Get accurals from the relevant group...
                Call _comodSerialise.CentralisedReadPayGroups(Batch)
                PayrollGroup = _comodFiles.Groups.At(mtDate)
                mbMapAccruals = PayrollGroup.UsesAccruals()
                MaxG = PayrollGroup.Groups.Count - 1
                For G = 0 To MaxG
                    If Not PayrollGroup.Groups(G).NotToPayroll Then
                        cboPayGroup.Items.Add(PayrollGroup.Groups(G).Name)
                    End If
                Next G
            Else
                'Cater for centralised payroll bureau....
                Added = New List(Of String)
                ' Otherwise every batch is read in turn, and mbMapAccruals becomes True if any
                ' batch uses accruals. Added stops a pay group name that appears in several
                ' batches from being listed twice. Example: batches with groups {A,B} and {B,C}
                ' give the combo A, B, C.
                BatchNames = _comodFiles.GarviDex.GetPayGroupBatchNames()
                For B = 0 To BatchNames.Count - 1
                    Call _comodSerialise.CentralisedReadPayGroups(BatchNames(B))
                    PayrollGroup = _comodFiles.Groups.At(mtDate)
                    If PayrollGroup.UsesAccruals() Then
                        mbMapAccruals = True
                    End If
                    Call PayrollGroup.GetAllAccrualNames()
                    MaxG = PayrollGroup.Groups.Count - 1
                    For G = 0 To MaxG
                        If Not Added.Contains(PayrollGroup.Groups(G).Name) Then
                            If Not PayrollGroup.Groups(G).NotToPayroll Then
                                Added.Add(PayrollGroup.Groups(G).Name)
                                cboPayGroup.Items.Add(PayrollGroup.Groups(G).Name)
                            End If
                        End If
                    Next G
                Next B
            End If
        Else
            ' The non-bureau case reads the current Groups without loading a batch first.
            PayrollGroup = _comodFiles.Groups.At(mtDate)
            mbMapAccruals = PayrollGroup.UsesAccruals()
            MaxG = PayrollGroup.Groups.Count - 1
            For G = 0 To MaxG
                If Not PayrollGroup.Groups(G).NotToPayroll Then
                    Me.cboPayGroup.Items.Add(PayrollGroup.Groups(G).Name)
                End If
            Next G
        End If

        ' For hosted Reckon, the credentials for CompanyFile are loaded into mMappings.MYOB before
        ' the form is shown.
        If Me.mPayrollFormat = modEnums.enmPayrollFormat.RECKON_HOSTED Then
            Call Payroll.Integration.ReckonApiBridge.LoadPayrollCredentials(CompanyFile, mMappings.MYOB)
        End If

    End Sub

#End Region

#Region " Screen Setup "

    ''' <summary>
    ''' Load runs after the constructor, so mbMapAccruals reflects Initialise. Without accruals the
    ''' accrual grid is hidden, and the form is narrowed unless a capture is running.
    ''' </summary>
    Private Sub frmSettingsDBMap_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If Not mbMapAccruals Then
            If Not AppSettings.ControlHelpers.CaptureInProgress Then
                Me.Width = 500
            End If
            Me.grdAccruals.Visible = False
        End If

        ' Accrual-only mode then reshapes the form into a small window showing only the accrual
        ' grid, whatever the test above did. It sets mbMapAccruals from msBatch's groups because
        ' the accrual-only constructor never ran Initialise.
        If Not OnlyShowAccrualMapping Then Exit Sub

        Me.Width = 350
        Me.Height = 350
        Me.grdMain.Visible = False
        Me.btnEmployeeMappings.Visible = (Me.mPayrollFormat = modEnums.enmPayrollFormat.ASCENDER)
        Me.grdAccruals.Visible = True
        Me.cboPayGroup.Visible = False
        Me.lblDefaultTrack.Visible = False
        Call _comodSerialise.CentralisedReadPayGroups(msBatch)
        If _comodFiles.Groups.At(mtDate).UsesAccruals() Then
            mbMapAccruals = True
        End If

    End Sub

    ''' <summary>
    ''' Setup runs once the form is first shown. During capture a waiting overlay covers the form,
    ''' and Using disposes it when setup ends.
    ''' </summary>
    Private Sub frmSettingsDBMap_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then Exit Sub
        If AppSettings.ControlHelpers.CaptureInProgress Then
            Using Overlay As New AppSettings.ControlHelpers.WaitingOverlay(Me)
                Call SetKeyFields()
            End Using
        Else
            Call SetKeyFields()
        End If
    End Sub

    ''' <summary>
    ''' Builds both grids for the current payroll format, and the order of steps matters. The
    ''' working lists are cloned before anything reads them, and category lists are fetched before
    ''' the combos are populated. mbLoaded is set before the first pay group is selected, so that
    ''' selection fills grdMain. Any failed read or refresh closes the form before it is enabled.
    ''' </summary>
    Private Sub SetKeyFields()

        Dim PayrollGroup As clGroups.clPayGroup
        Dim PayrollFormat As modEnums.enmPayrollFormat
        Dim DB As PayrollExporter.IAppInfo
        Dim IsText As Boolean
        Dim Title As String
        Dim AccrualCats As List(Of Xero.modXero.clsPayCat)
        Dim AccrualList As List(Of String)
        Dim TrackList As List(Of String)
        Dim DefaultList As List(Of String)
        Dim AccrualNames As List(Of String)
        Dim C As Integer, N As Integer, M As Integer
        Dim MapIndex As Integer
        Dim AccrualText As String
        Dim TrackText As String

        Call Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)

        If AppSettings.ControlHelpers.CaptureInProgress Then
            ' Only during capture. Failure closes the dialog. GarviDexMappings, ParallelMappings
            ' and the parallels objects are the ones written back in btnOK_Click's capture branch,
            ' which runs under the same condition.
            If Not _comodSerialise.ReadUserSettingsAPI2_0(Me, Cloud.Session.modSession.Username, New ObsaTo.Core.UserSettings, New ObsaTo.Core.UserSettings, False, False) Then
                Me.Close()
                Exit Sub
            End If
            If Me.mRunningParallel Then
                If Not _comodSerialise.ReadParallelsAPI2_0(Me, Cloud.Session.modSession.Username, GarviDexParallels, ParallelParallels, True, False) Then
                    Me.Close()
                    Exit Sub
                End If
            Else
                If Not _comodSerialise.ReadMappingsAPI2_0(Me, Cloud.Session.modSession.Username, GarviDexMappings, ParallelMappings, True) Then
                    Me.Close()
                    Exit Sub
                End If
            End If
        End If

        ' The form stays disabled while remote lists are fetched, so the user cannot edit
        ' half-built grids.
        Me.Enabled = False

        ' A missing MYOB section is created so that the clones and every later mMappings.MYOB
        ' access have an object to work on.
        If mMappings.MYOB Is Nothing Then
            mMappings.MYOB = New clGlobalSettings.MyobSettings
        End If
        ' Edits go to these clones; mMappings is changed again only by btnOK_Click.
        mMYOBMappings = _comodMain.Clone(Of List(Of clGlobalSettings.MyobSettings.clMapping))(mMappings.MYOB.Mappings)
        mMYOBAccrualMappings = _comodMain.Clone(Of List(Of clGlobalSettings.MyobSettings.clAccrualMapping))(mMappings.MYOB.AccrualMappings)

        ' Pay details are offered only for the two Xero formats, and only to system engineers.
        Me.btnShowPayDetails.Visible = ((mPayrollFormat = modEnums.enmPayrollFormat.XERO_API) OrElse (mPayrollFormat = modEnums.enmPayrollFormat.XERO_WEB_AUTH_ONCE)) AndAlso (_comodFiles.Access.IsSystemEngineer)

        PayrollFormat = mPayrollFormat
        Select Case PayrollFormat
            ' The four named cases fetch no category list. Column 2 becomes free text with its own
            ' header, and every case except ATTACHE also hides the accrual grid.
            Case modEnums.enmPayrollFormat.ATTACHE, modEnums.enmPayrollFormat.ATTACHE_BI
                Me.Text = StringTable.StringTable.GetMessageText(400708)
                Me.grdMain.usrColumns(2).Type = uctGrid.enumType.TEXT
                Me.grdMain.usrColumns(2).HeaderText = StringTable.StringTable.GetMessageText(400762)
            Case modEnums.enmPayrollFormat.WAGEEASY
                Me.Text = "WageEasy"
                Me.grdMain.usrColumns(2).Type = uctGrid.enumType.TEXT
                Me.grdMain.usrColumns(2).HeaderText = StringTable.StringTable.GetMessageText(400858)
                Me.grdAccruals.Visible = False
            Case modEnums.enmPayrollFormat.ACCRIVIA
                Me.Text = StringTable.StringTable.GetMessageText(400904)
                Me.grdMain.usrColumns(2).Type = uctGrid.enumType.TEXT
                Me.grdMain.usrColumns(2).HeaderText = StringTable.StringTable.GetMessageText(400962)
                Me.grdAccruals.Visible = False
            Case modEnums.enmPayrollFormat.EMPLOYMENT_INNOVATIONS
                Me.Text = StringTable.StringTable.GetMessageText(401026)
                Me.grdMain.usrColumns(2).HeaderText = StringTable.StringTable.GetMessageText(401102)
                Me.grdMain.usrColumns(2).Type = uctGrid.enumType.TEXT
                Me.grdAccruals.Visible = False
            Case Else
                ' Every other format asks its database object for titles and lists. When the
                ' factory returns Nothing, the grids keep their designer setup.
                DB = DialogLauncher.PayrollDatabaseFactory.CreateDatabase(Me, mPayrollFormat)
                If DB IsNot Nothing Then
                    Me.Text = DB.App_Title & StringTable.StringTable.GetMessageText(354174)
                    ' IsText is reset before TimesheetColumnTitle, which can set it to make column
                    ' 2 free text instead of a combo.
                    IsText = False
                    Title = DB.TimesheetColumnTitle(True, IsText, "")
                    Me.grdMain.usrColumns(2).HeaderText = Title
                    If IsText Then
                        Me.grdMain.usrColumns(2).Type = uctGrid.enumType.TEXT
                    End If
                    If DB.AllowRefreshTimesheetColumnCodeList() Then
                        ' Fills maCats and maHourTypes. A False return closes the form and ends
                        ' SetKeyFields early.
                        If Not DB.RefreshTimesheetColumnCodeList(Me, mPayrollFormat, mMappings.MYOB, msUserID, msPassword, msSiteName, maCats, maHourTypes) Then
                            Me.Close()
                            Exit Sub
                        End If
                        If Not IsText Then
                            Me.grdMain.usrColumns(2).ComboList.Populate(GetCategoryNames())
                        End If
                    End If

                    ' AccrualTitle receives IsText as the timesheet title call left it and can
                    ' change it. When it ends True, the accrual column becomes free text.
                    Title = DB.AccrualTitle(IsText)
                    Me.grdAccruals.usrColumns(1).HeaderText = Title
                    If IsText Then
                        Me.grdAccruals.usrColumns(1).Type = uctGrid.enumType.TEXT
                    End If
                    If DB.AllowRefreshAccrualsList() Then
                        AccrualCats = New List(Of Xero.modXero.clsPayCat)
                        ' Accrual categories are fetched into a local list. Only their names reach
                        ' the combo, and only when the column is not free text.
                        If Not DB.RefreshAccrualsList(Me, mPayrollFormat, mMappings.MYOB, msSiteName, AccrualCats) Then
                            Me.Close()
                            Exit Sub
                        End If
                        AccrualList = New List(Of String)
                        For C = 0 To AccrualCats.Count - 1
                            AccrualList.Add(AccrualCats(C).Name)
                        Next C
                        If Not IsText Then
                            Me.grdAccruals.usrColumns(1).ComboList.Populate(AccrualList)
                        End If
                    End If

                    ' For these four formats the accrual column gets a fixed list, populated after
                    ' any accrual list above. It has two string-table entries, plus a third for
                    ' HR3.
                    If mPayrollFormat = modEnums.enmPayrollFormat.RECKON_HOSTED OrElse _
                       mPayrollFormat = modEnums.enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE OrElse _
                       mPayrollFormat = modEnums.enmPayrollFormat.QUICKBOOKS OrElse _
                       mPayrollFormat = modEnums.enmPayrollFormat.HR3 Then
                        TrackList = New List(Of String)
                        TrackList.Add(StringTable.StringTable.GetMessageText(336770))
                        TrackList.Add(StringTable.StringTable.GetMessageText(336738))
                        If mPayrollFormat = modEnums.enmPayrollFormat.HR3 Then
                            TrackList.Add(StringTable.StringTable.GetMessageText(336930))
                        End If
                        Me.grdAccruals.usrColumns(1).ComboList.Populate(TrackList)
                    End If
                End If
        End Select

        ' The enum's zero value gets its own two-entry accrual list. It is populated after the
        ' Select, so it applies whichever case ran.
        If mPayrollFormat = 0 Then
            DefaultList = New List(Of String)
            DefaultList.Add(StringTable.StringTable.GetMessageText(336770))
            DefaultList.Add(StringTable.StringTable.GetMessageText(401152))
            Me.grdAccruals.usrColumns(1).ComboList.Populate(DefaultList)
        End If

        ' Each accrual name finds its saved target by a forward scan that takes the first match.
        ' With batches and per-batch mapping both on, Batch and name must match; otherwise the
        ' name alone is compared. Example: mappings [(B1,Leave,X),(B2,Leave,Y)] with msBatch B2
        ' give Y per batch, but X when names alone are compared. An unmapped accrual shows an
        ' empty target.
        PayrollGroup = _comodFiles.Groups.At(mtDate)
        If PayrollGroup.UsesAccruals() Then
            AccrualNames = PayrollGroup.GetAllAccrualNames()
            For N = 0 To AccrualNames.Count - 1
                MapIndex = -1
                AccrualText = ""
                For M = 0 To mMappings.MYOB.AccrualMappings.Count - 1
                    If _comodFiles.GarviDex.UsePayGroupBatches AndAlso _comodFiles.GarviDex.MYOBByBatch Then
                        If mMappings.MYOB.AccrualMappings(M).Batch = msBatch AndAlso mMappings.MYOB.AccrualMappings(M).AccrualName = AccrualNames(N) Then
                            MapIndex = M
                            Exit For
                        End If
                    Else
                        If mMappings.MYOB.AccrualMappings(M).AccrualName = AccrualNames(N) Then
                            MapIndex = M
                            Exit For
                        End If
                    End If
                Next M
                AccrualText = If(MapIndex = -1, "", mMappings.MYOB.AccrualMappings(MapIndex).MYOBAccrual)
                Me.grdAccruals.usrRows.Add(AccrualNames(N), New Object() {AccrualNames(N), AccrualText})
            Next N
            ' Rows are sorted by accrual name once all of them are added.
            Me.grdAccruals.usrSort(0, SortOrder.Ascending, -1)
        End If

        ' For Xero the default track combo lists every hour type. The stored DefaultJobCode is
        ' first looked up as an hour type ID. When no ID matches, the stored text is shown as it
        ' is, which is how a name saved by btnOK_Click is displayed.
        If _comodMain.UsingXero(Me.mRunningParallel) Then
            Me.lblDefaultTrack.Visible = True
            Me.cboDefaultTrack.Visible = True
            For C = 0 To maHourTypes.Count - 1
                Me.cboDefaultTrack.Items.Add(maHourTypes(C).Name)
            Next C
            If mMappings.MYOB.DefaultJobCode <> "" Then
                TrackText = GetHourTypeName(mMappings.MYOB.DefaultJobCode)
                If TrackText = "" Then
                    TrackText = mMappings.MYOB.DefaultJobCode
                End If
                Me.cboDefaultTrack.Text = TrackText
            End If
            Me.UseWaitCursor = False
        End If

        ' Setting mbLoaded before selecting index 0 lets SelectedIndexChanged run and build
        ' grdMain for the first pay group. With an empty combo, as in accrual-only mode, grdMain
        ' stays empty.
        mbLoaded = True

        If Me.cboPayGroup.Items.Count > 0 Then
            Me.cboPayGroup.SelectedIndex = 0
        End If

        Me.Enabled = True

    End Sub

#End Region

#Region " setup cat and track lists for comboboxes "

    ''' <summary>
    ''' Returns the first index in maCats whose Name equals CatName exactly, or -1.
    ''' StoreGridMappings turns -1 into an empty stored category.
    ''' </summary>
    Private Function GetCategoryIndex(ByVal CatName As String) As Integer

        Dim C As Integer
        Dim Last As Integer

        Last = maCats.Count - 1
        For C = 0 To Last
            Select Case (maCats(C).Name = CatName)
                Case True
                    Return C
            End Select
        Next C
        Return -1

    End Function

    ''' <summary>
    ''' Reverse lookup by ID. It returns the first matching category's Name, or an empty string that
    ''' callers treat as not found.
    ''' </summary>
    Private Function GetCategoryName(ByVal TrackID As String) As String

        Dim C As Integer
        Dim Last As Integer

        Last = maCats.Count - 1
        For C = 0 To Last
            Select Case (maCats(C).ID = TrackID)
                Case True
                    Return maCats(C).Name
            End Select
        Next C
        Return ""

    End Function

    ''' <summary>
    ''' The same ID lookup over maHourTypes, used for the default track combo.
    ''' </summary>
    Private Function GetHourTypeName(ByVal TrackID As String) As String

        Dim C As Integer
        Dim Last As Integer

        Last = maHourTypes.Count - 1
        For C = 0 To Last
            Select Case (maHourTypes(C).ID = TrackID)
                Case True
                    Return maHourTypes(C).Name
            End Select
        Next C
        Return ""

    End Function

    ''' <summary>
    ''' Returns the category names in maCats order, used as the column-2 combo list.
    ''' </summary>
    Private Function GetCategoryNames() As List(Of String)

        Dim Names As New List(Of String)
        Dim C As Integer

        For C = 0 To maCats.Count - 1
            Names.Add(maCats(C).Name)
        Next C
        Return Names

    End Function

#End Region

#Region " Mappings "

    ''' <summary>
    ''' Moves grdMain, and grdAccruals when IncludeAccruals is set, into the working lists. It
    ''' deletes the entries these rows replace and appends one entry per row. SelectedIndexChanged
    ''' calls it with False before clearing the grid for another group; OK calls it with True.
    ''' Entries are keyed by msSiteName when MYOBBySite is set and by msBatch otherwise.
    ''' </summary>
    Private Sub StoreGridMappings(ByVal IncludeAccruals As Boolean)

        Dim Names As List(Of String)
        Dim C As Integer
        Dim G As Integer
        Dim M As Integer
        Dim R As Integer
        Dim PayCat As String
        Dim CatIndex As Integer
        Dim AccrualText As String

        ' miPayGroupIndex stays -1 until AddGroupColumns finds a group. With no pay group there
        ' are no pay category rows to keep. In accrual-only mode just the accrual rows replace their
        ' old entries, keyed by site name, an empty batch name for the zero payroll format, or
        ' msBatch.
        If miPayGroupIndex = -1 Then
            'Enterprise Only....
            If OnlyShowAccrualMapping Then
                If IncludeAccruals Then
                    ' When mapping by site the key is the site name. Otherwise it is an empty
                    ' batch for the zero payroll format and msBatch for any other. Removing
                    ' matches before adding means saving twice still leaves one entry per accrual.
                    Dim AccrualBatch As String = If(_comodFiles.GarviDex.MYOBBySite, msSiteName, If(mPayrollFormat = 0, "", msBatch))
                    For R = 0 To Me.grdAccruals.usrRows.Count - 1
                        AccrualText = CStr(Me.grdAccruals(1, R).Value)
                        For M = mMYOBAccrualMappings.Count - 1 To 0 Step -1
                            If mMYOBAccrualMappings(M).AccrualName = CStr(Me.grdAccruals.usrRows(R).Tag) AndAlso mMYOBAccrualMappings(M).Batch = AccrualBatch Then
                                mMYOBAccrualMappings.RemoveAt(M)
                            End If
                        Next M
                        mMYOBAccrualMappings.Add(New clGlobalSettings.MyobSettings.clAccrualMapping(AccrualBatch, CStr(Me.grdAccruals.usrRows(R).Tag), AccrualText))
                    Next R
                End If
            End If
            Exit Sub
        End If

        ' Per batch or per site, entries whose Batch is no longer among the current site or batch
        ' names are dropped first. Then this site's or batch's entries for the pay group being
        ' saved are dropped, and other groups and batches are left untouched.
        If (_comodFiles.GarviDex.UsePayGroupBatches AndAlso _comodFiles.GarviDex.MYOBByBatch) OrElse _comodFiles.GarviDex.MYOBBySite Then
            Names = If(_comodFiles.GarviDex.MYOBBySite, _comodFiles.GarviDex.GetMainSiteNames(), _comodFiles.GarviDex.GetPayGroupBatchNames())

            For C = mMYOBMappings.Count - 1 To 0 Step -1
                If Not Names.Contains(mMYOBMappings(C).Batch) Then
                    mMYOBMappings.RemoveAt(C)
                ElseIf _comodFiles.GarviDex.MYOBBySite Then
                    If mMYOBMappings(C).Batch = msSiteName Then
                        If mMYOBMappings(C).PayGroup = Me.cboPayGroup.Items(miPayGroupIndex) Then
                            mMYOBMappings.RemoveAt(C)
                        End If
                    End If
                Else
                    If mMYOBMappings(C).Batch = msBatch Then
                        If mMYOBMappings(C).PayGroup = Me.cboPayGroup.Items(miPayGroupIndex) Then
                            mMYOBMappings.RemoveAt(C)
                        End If
                    End If
                End If
            Next C

            ' The accrual scan does the same pruning and, when saving accruals, also removes every
            ' entry for this site or batch. It runs once per accrual row, but passes after the
            ' first find nothing more to remove. With no accrual rows, no accrual entry is
            ' removed.
            For G = 0 To Me.grdAccruals.usrRows.Count - 1
                For M = mMYOBAccrualMappings.Count - 1 To 0 Step -1
                    If Not Names.Contains(mMYOBAccrualMappings(M).Batch) Then
                        mMYOBAccrualMappings.RemoveAt(M)
                    ElseIf IncludeAccruals Then
                        If mMYOBAccrualMappings(M).Batch = If(_comodFiles.GarviDex.MYOBBySite, msSiteName, msBatch) Then
                            mMYOBAccrualMappings.RemoveAt(M)
                        End If
                    End If
                Next M
            Next G
        Else
            ' Without batches or sites, the pay group name alone is the key. Its entries are
            ' removed across every Batch, and saving accruals clears the whole accrual list.
            For C = mMYOBMappings.Count - 1 To 0 Step -1
                If mMYOBMappings(C).PayGroup = Me.cboPayGroup.Items(miPayGroupIndex) Then
                    mMYOBMappings.RemoveAt(C)
                End If
            Next C
            If IncludeAccruals Then
                mMYOBAccrualMappings.Clear()
            End If
        End If

        ' Adds one mapping per grid row, keyed by the row's Tag as the column name and by the pay
        ' group at miPayGroupIndex.
        For R = 0 To Me.grdMain.usrRows.Count - 1
            PayCat = CStr(Me.grdMain(2, R).Value)
            ' For Xero, the chosen category is stored as its Type, a string-table separator and
            ' its Name. A name not found in maCats is stored as an empty string.
            If _comodMain.UsingXero(Me.mRunningParallel) Then
                CatIndex = GetCategoryIndex(PayCat)
                If CatIndex <> -1 Then
                    PayCat = maCats(CatIndex).Type & StringTable.StringTable.GetMessageText(12144) & maCats(CatIndex).Name
                Else
                    PayCat = ""
                End If
            End If
            If _comodFiles.GarviDex.MYOBBySite Then
                mMYOBMappings.Add(New clGlobalSettings.MyobSettings.clMapping(msSiteName, CStr(Me.cboPayGroup.Items(miPayGroupIndex)), CStr(Me.grdMain.usrRows(R).Tag), PayCat))
            Else
                mMYOBMappings.Add(New clGlobalSettings.MyobSettings.clMapping(msBatch, CStr(Me.cboPayGroup.Items(miPayGroupIndex)), CStr(Me.grdMain.usrRows(R).Tag), PayCat))
            End If
        Next R

        ' Accrual rows are appended after the deletions above and keyed the same way as the pay
        ' category rows.
        If IncludeAccruals Then
            For R = 0 To Me.grdAccruals.usrRows.Count - 1
                AccrualText = CStr(Me.grdAccruals(1, R).Value)
                If _comodFiles.GarviDex.MYOBBySite Then
                    mMYOBAccrualMappings.Add(New clGlobalSettings.MyobSettings.clAccrualMapping(msSiteName, CStr(Me.grdAccruals.usrRows(R).Tag), AccrualText))
                Else
                    mMYOBAccrualMappings.Add(New clGlobalSettings.MyobSettings.clAccrualMapping(msBatch, CStr(Me.grdAccruals.usrRows(R).Tag), AccrualText))
                End If
            Next R
        End If

    End Sub

    ''' <summary>
    ''' Scans from the end, so when several entries match the site or batch, pay group and column,
    ''' the last one added wins. That is the entry StoreGridMappings wrote most recently. Returns an
    ''' empty string when nothing matches.
    ''' </summary>
    Private Function GetMappedPayCategory(ByVal PayGroup As String, ByVal ColumnName As String) As String

        Dim G As Integer

        For G = mMYOBMappings.Count - 1 To 0 Step -1
            If _comodFiles.GarviDex.MYOBBySite Then
                If msSiteName = mMYOBMappings(G).Batch AndAlso mMYOBMappings(G).PayGroup = PayGroup AndAlso mMYOBMappings(G).ColumnName = ColumnName Then
                    Return mMYOBMappings(G).MYOBPayCategory
                End If
            Else
                If msBatch = mMYOBMappings(G).Batch AndAlso mMYOBMappings(G).PayGroup = PayGroup AndAlso mMYOBMappings(G).ColumnName = ColumnName Then
                    Return mMYOBMappings(G).MYOBPayCategory
                End If
            End If
        Next G
        Return ""

    End Function

    ''' <summary>
    ''' Saves the outgoing group's rows, still indexed by the old miPayGroupIndex, before clearing
    ''' grdMain and collecting columns for the new selection. Reversing this order would file the
    ''' old rows under the new group.
    ''' </summary>
    Private Sub cboPayGroup_SelectedIndexChanged(ByVal sender As Object, ByVal eventArgs As System.EventArgs) Handles cboPayGroup.SelectedIndexChanged

        Dim Entries As List(Of ColumnEntry)
        Dim Names As List(Of String)
        Dim PayrollGroup As clGroups.clPayGroup
        Dim B As Integer, G As Integer, E As Integer
        Dim PayCat As String
        Dim Parts() As String

        If Not mbLoaded Then Exit Sub

        Call StoreGridMappings(False)
        Me.grdMain.usrRows.Clear()
        Entries = New List(Of ColumnEntry)

        ' This bureau branch needs UsePayGroupBatches. When neither per-batch nor per-site mapping
        ' applies, columns from every non-excluded group of every batch are merged into one list.
        If _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau AndAlso _comodFiles.GarviDex.UsePayGroupBatches Then
            If _comodFiles.GarviDex.MYOBByBatch OrElse _comodFiles.GarviDex.MYOBBySite Then
                ' Rereading msBatch's groups makes AddGroupColumns look up the selected group
                ' within this batch.
                Call _comodSerialise.CentralisedReadPayGroups(msBatch)
                Call AddGroupColumns(Me.cboPayGroup.Text, Entries)
            Else
                Names = _comodFiles.GarviDex.GetPayGroupBatchNames()
                For B = 0 To Names.Count - 1
                    Call _comodSerialise.CentralisedReadPayGroups(Names(B))
                    PayrollGroup = _comodFiles.Groups.At(mtDate)
                    For G = 0 To PayrollGroup.Groups.Count - 1
                        If Not PayrollGroup.Groups(G).NotToPayroll Then
                            Call AddGroupColumns(PayrollGroup.Groups(G).Name, Entries)
                        End If
                    Next G
                Next B
            End If
        Else
            Call AddGroupColumns(Me.cboPayGroup.Text, Entries)
        End If

        ' Stored categories are looked up under the selected pay group's name, even when the
        ' columns were merged from several groups.
        If Me.grdMain.usrColumns.Count > 0 Then
            For E = 0 To Entries.Count - 1
                PayCat = GetMappedPayCategory(Me.cboPayGroup.Text, Entries(E)._columnName)
                If _comodMain.UsingXero(Me.mRunningParallel) Then
                    ' A Xero entry that splits on a tab into exactly two parts has its second part
                    ' looked up as a category ID and shown by name, falling back to the part
                    ' itself. Any other shape is shown as stored.
                    Parts = PayCat.Split(New Char() {ControlChars.Tab})
                    If Parts.Length = 2 Then
                        PayCat = GetCategoryName(Parts(1))
                        If PayCat = "" Then
                            PayCat = Parts(1)
                        End If
                    End If
                End If
                ' Column 1 shows every distinct rate for the column, joined by tabs. The entry's
                ' column name becomes the row key that StoreGridMappings reads back.
                Me.grdMain.usrRows.Add(Entries(E)._columnName, New Object() {Entries(E).GetDisplayName(), Entries(E).JoinValues(), PayCat})
            Next E
        End If

    End Sub

    ''' <summary>
    ''' Appends a ColumnEntry for each column the group uses that is sent to payroll and is either
    ''' not on an alternative rate or not mapped to MYOB. A column already in Entries, possibly from
    ''' another group, gains its rate text only if that text is new. An unknown group name leaves
    ''' Entries and miPayGroupIndex unchanged. A customised award batch must exist for msBatch.
    ''' </summary>
    Private Sub AddGroupColumns(ByVal GroupName As String, ByRef Entries As List(Of ColumnEntry))

        Dim PayrollGroup As clGroups.clPayGroup
        Dim GroupIndex As Integer
        Dim C As Integer, LastC As Integer
        Dim RateText As String
        Dim Multiplier As Single
        Dim FixedRate As Single
        Dim E As Integer, LastE As Integer
        Dim Found As Boolean

        PayrollGroup = _comodFiles.Groups.At(mtDate)
        GroupIndex = PayrollGroup.IndexOfGroup(GroupName)
        If GroupIndex = -1 Then Exit Sub

        ' Recording the combo index here is what lets the next StoreGridMappings call save these
        ' rows.
        miPayGroupIndex = Me.cboPayGroup.SelectedIndex

        LastC = PayrollGroup.Columns.Count - 1
        For C = 0 To LastC
            If PayrollGroup.GroupUsesColumn(PayrollGroup.Groups(GroupIndex).Name, PayrollGroup.Columns(C).Name, False) Then
                If Not PayrollGroup.Columns(C).NotToPayroll Then
                    If Not PayrollGroup.Columns(C).UseAltRate OrElse Not PayrollGroup.Columns(C).MapToMYOB Then
                        RateText = ""
                        ' The rate text comes from the award. With no fixed rate (-1) it is the
                        ' multiplier alone, so 1.5 gives "1.5". Otherwise the product is formatted
                        ' after a prefix, so rate 20 with multiplier 1.5 formats 30, and a suffix
                        ' is added for columns that are not dollar amounts.
                        Multiplier = AwardUtilsv2_0.modAPIAwardv2_0.GetMultiplier(PayrollGroup.Columns(C), _comodFiles.CustomisedAwardBatches.Items(msBatch).CustomisedAward)
                        FixedRate = AwardUtilsv2_0.modAPIAwardv2_0.GetFixedRate(PayrollGroup.Columns(C), _comodFiles.CustomisedAwardBatches.Items(msBatch).CustomisedAward)
                        If FixedRate = -1 Then
                            RateText = CStr(Multiplier)
                        ElseIf PayrollGroup.Columns(C).IsDollars Then
                            RateText = StringTable.StringTable.GetMessageText(32352) & Format(FixedRate * Multiplier, StringTable.StringTable.GetMessageText(4932))
                        Else
                            RateText = StringTable.StringTable.GetMessageText(32352) & Format(FixedRate * Multiplier, StringTable.StringTable.GetMessageText(4932)) & StringTable.StringTable.GetMessageText(401176)
                        End If

                        ' Entries merge by column name. Example: two groups with the same column
                        ' at multipliers 1.5 and 2 give one entry with values 1.5 and 2.
                        Found = False
                        LastE = Entries.Count - 1
                        For E = 0 To LastE
                            If Entries(E)._columnName = PayrollGroup.Columns(C).Name Then
                                If Not Entries(E)._values.Contains(RateText) Then
                                    Entries(E)._values.Add(RateText)
                                End If
                                Found = True
                            End If
                        Next E
                        If Not Found Then
                            Entries.Add(New ColumnEntry(PayrollGroup.Columns(C).Name, PayrollGroup.Columns(C).Alias, RateText))
                        End If
                    End If
                End If
            End If
        Next C

    End Sub

#End Region

#Region " Validation "
    ''' <summary>
    ''' Shows a message and returns False when two or more accrual rows map to the same non-empty
    ''' target; empty targets never count. Example: targets A, B, A, empty, empty report only A.
    ''' Each row is compared with every later row up to its first match, and each duplicate value is
    ''' listed once.
    ''' </summary>
    Public Function ValidateAccrualGrid() As Boolean

        'Compare with col 1....alerts...
        Dim R As Integer
        Dim LastRow As Integer
        Dim V As Integer
        Dim Last As Integer
        Dim Msg As String
        Dim Alerts As List(Of String)
        Dim Current As String
        Dim Other As String

        Alerts = New List(Of String)
        LastRow = Me.grdAccruals.usrRows.Count - 1
        For R = 0 To LastRow
            Current = CStr(Me.grdAccruals(1, R).Value)
            For V = R + 1 To Me.grdAccruals.usrRows.Count - 1
                Other = CStr(Me.grdAccruals(1, V).Value)
                If Other <> "" Then
                    If Other = Current Then
                        If Not Alerts.Contains(Current) Then
                            Alerts.Add(Current)
                        End If
                        Exit For
                    End If
                End If
            Next V
        Next R

        If Alerts.Count > 0 Then
            Msg = "Duplicate Accrual Columns MYOB to Garvidex Mappings:"
            Last = Alerts.Count - 1
            For V = 0 To Last
                ' Each name is followed by a comma and a space, then the closing string-table text
                ' is added.
                Msg = Msg & Alerts.Item(V) & ", "
            Next V
            Msg = Msg & StringTable.StringTable.GetMessageText(401310)
            WelroDex.MessageBox.modMessageBox.Show(Me, Msg, StringTable.StringTable.GetMessageText(401502))
            Return False
        End If

        Return True

    End Function

#End Region

#Region " Command Buttons "

#Region " Accept "
    ''' <summary>
    ''' Validation runs first, so a duplicate accrual target leaves the form open with nothing
    ''' stored.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click

        Dim R As Integer
        Dim Drivers As List(Of String)
        Dim UserSet As ObsaTo.Core.UserSettings
        Dim ParSet As ObsaTo.Core.UserSettings

        'Alert of duplicate column mappings to accurals...
        If Not ValidateAccrualGrid() Then
            Exit Sub
        End If

        ' The default track is saved as the combo's displayed text, or cleared when nothing is
        ' selected.
        If _comodMain.UsingXero(Me.mRunningParallel) Then
            If cboDefaultTrack.SelectedIndex <> -1 Then
                Me.mMappings.MYOB.DefaultJobCode = cboDefaultTrack.Text
            Else
                Me.mMappings.MYOB.DefaultJobCode = ""
            End If
        End If

        ' Saves the visible pay group and the accruals into the working lists before pruning.
        Call StoreGridMappings(True)

        'Set Drivers List...
        Drivers = New List(Of String)
        ' Drivers holds every pay group name in the combo. Entries for this site or batch that
        ' name a pay group not in it are removed, while other sites' and batches' entries are
        ' kept.
        For R = 0 To Me.cboPayGroup.Items.Count - 1
            Drivers.Add(CStr(Me.cboPayGroup.Items(R)))
        Next R

        'Set key fields - paygroups...
        For R = mMYOBMappings.Count - 1 To 0 Step -1
            If _comodFiles.GarviDex.MYOBBySite Then
                If mMYOBMappings(R).Batch = msSiteName Then
                    If Not Drivers.Contains(mMYOBMappings(R).PayGroup) Then
                        mMYOBMappings.RemoveAt(R)
                    End If
                End If
            Else
                If mMYOBMappings(R).Batch = msBatch Then
                    If Not Drivers.Contains(mMYOBMappings(R).PayGroup) Then
                        mMYOBMappings.RemoveAt(R)
                    End If
                End If
            End If
        Next R

        ' Only here do the working lists reach mMappings, again as clones.
        Me.mMappings.MYOB.Mappings = _comodMain.Clone(Of List(Of clGlobalSettings.MyobSettings.clMapping))(mMYOBMappings)
        Me.mMappings.MYOB.AccrualMappings = _comodMain.Clone(Of List(Of clGlobalSettings.MyobSettings.clAccrualMapping))(Me.mMYOBAccrualMappings)

        ' During capture, the default job code is also written to the parallel user settings. Then
        ' the mappings or parallels read in SetKeyFields are rebuilt from mMappings and written
        ' back through the API. If the user settings read fails, that write is skipped, but the
        ' mapping write still runs.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            UserSet = Nothing
            ParSet = Nothing
            If UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.Read(Me, Cloud.Session.modSession.Username, UserSet, ParSet, True, False) Then
                ParSet.DB.DefaultJobCode = Me.mMappings.MYOB.DefaultJobCode
                UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.Write(Me, Cloud.Session.modSession.Username, UserSet, ParSet, True)
            End If

            If Not Me.mRunningParallel Then
                Call MappingUtilsv2_0.modAPIMappingsv2_0.ConvertFromGlobalSettings(ParallelMappings, mMappings)
                'Write to DB...
                _comodSerialise.WriteMappingsAPI2_0(Me, Cloud.Session.modSession.Username, GarviDexMappings, ParallelMappings, True)
            Else
                'MYOBParallel....
                Me.mMappings.Parallel = Me.mMappings.MYOB
                ' The parallel branch copies the MYOB section into Parallel before converting.
                Call ParallelUtilsv2_0.modAPIParallelsv2_0.ConvertFromGlobalSettings(ParallelParallels, Me.mMappings)
                'Write to DB...
                _comodSerialise.WriteParallelsAPI2_0(Me, Cloud.Session.modSession.Username, GarviDexParallels, ParallelParallels, True)
            End If
        End If

        Me.Close()

    End Sub
#End Region

    ''' <summary>
    ''' Closes without copying the working lists back. mMappings keeps what it held on entry, apart
    ''' from a MYOB section SetKeyFields may have created or Reckon credentials Initialise may have
    ''' loaded.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs on every close, including OK, Cancel and closes after failed reads. It calls
    ''' CentralisedReadPayGroups with an empty batch name after the form has read groups for
    ''' specific batches.
    ''' </summary>
    Private Sub frmSettingsDBMap_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Call _comodSerialise.CentralisedReadPayGroups("")
    End Sub

#End Region

#Region " Show Pay Details "

    ''' <summary>
    ''' Shows maCats in a non-modal window. The button is visible only for the Xero formats and only
    ''' to system engineers.
    ''' </summary>
    Private Sub btnShowPayDetails_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnShowPayDetails.Click
        Dim PayDetails As New frmPayDetails(maCats)
        PayDetails.Show(Me)
    End Sub

#End Region

#Region " Employee Mapping "
    ''' <summary>
    ''' Opens modally on mMappings.MYOB itself, not on the working lists. The button is visible only
    ''' for ASCENDER.
    ''' </summary>
    Private Sub btnEmployeeMappings_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnEmployeeMappings.Click

        'Choose the staff and the account the pay should be sent to in MYOB...
        Dim EmployeeMapping As New frmEmployeeMapping(Me.mMappings.MYOB, msBatch, msSiteName)
        EmployeeMapping.ShowDialog(Me)

    End Sub
#End Region

#Region " Column Entry "

    ''' <summary>
    ''' Collects one grid row: a payroll column, its alias, and every distinct rate text found for
    ''' it across the groups added.
    ''' </summary>
    Private Class ColumnEntry
        Public _columnName As String 'MYOB..
        Public _alias As String 'LS..
        ''' <summary>
        ''' Starts with the constructor's rate text. AddGroupColumns appends further texts only when
        ''' they are not already present.
        ''' </summary>
        Public _values As List(Of String) = New List(Of String)

        Public Sub New(ByVal ColumnName As String, ByVal ColumnAlias As String, ByVal Value As String)
            _columnName = ColumnName
            _alias = ColumnAlias
            _values.Add(Value)
        End Sub

        ''' <summary>
        ''' Name of the item in the grid
        ''' </summary>
        Public Function GetDisplayName() As String
            ' An empty alias falls back to the column name.
            If _alias = "" Then
                Return _columnName
            Else
                Return _alias
            End If
        End Function

        ''' <summary>
        ''' Joins the rate texts with tabs and no trailing tab, so a single value comes back alone.
        ''' </summary>
        Public Function JoinValues() As String
            Dim Value As String
            Dim Last As Integer
            Dim C As Integer

            Value = ""
            Last = _values.Count - 1
            For C = 0 To Last
                If C > 0 Then
                    Value &= vbTab
                End If
                Value &= _values.Item(C)
            Next C
            Return Value
        End Function

    End Class

#End Region

End Class
End Namespace
