' Edits payroll accrual mappings in a form that loads its data when first shown. The Shown handler
' reads either parallel or regular mappings through the API, depending on the constructor's flag,
' and fills _fileMappings with the matching custom accrual import layouts. It then calls
' LoadMybSettings, which takes mappings from the MYOB settings and fills the batch combo, pay
' groups, accrual grid and payroll-format list. _fileMappings must be set before LoadMybSettings
' runs, because both the batch combo and the format list read it.
Imports Helpers2
Imports WelroDex
Imports WelroDex.clsGenericAccrImport
Imports WelroDex.clGlobalSettings
Imports WelroDex.clGlobalSettings.MyobSettings
Imports WelroDex.modEnums

Namespace PayrollMapping
Partial Friend Class AccrualMappingForm
    Inherits System.Windows.Forms.Form

    Public HasChanges As Boolean = False

    Private _Mappings As List(Of clMapping)
    Private _accrualMappings As New List(Of clAccrualMapping)

    Private _batchFilter As String = ""

    Private IsDirty As Boolean = False

    Public Sub New(ByVal Owner As RosterForms.RosterForm, ByVal CopyToMultipleProfiles As Boolean, ByVal _Payroll_Format As enmPayrollFormat, ByVal GlobalSettings As clGlobalSettings)

        Me._parentForm = Owner

        ' This flag later decides whether LoadMe reads the parallel or the regular mappings and
        ' layouts.
        IsDirty = CopyToMultipleProfiles

        Me._payrollFormat = _Payroll_Format

        Me._globalSettings = GlobalSettings

        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Load only skins and sizes the form; all data loading waits for the Shown event in LoadMe.
    ''' </summary>
    Private Sub HandleFormLoad2(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load

        SkinModule.SkinFormAndFitScreen(Me, True)

    End Sub

    Private Sub LoadMe(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown

        If IsDirty Then

            Dim tParallel As ObsaTo.Core.Parallel = Nothing
            ReadParallelsAPI2_0(Me, Cloud.Session.modSession.Username, tParallel, Nothing, True, False)

            'load parallel genric importers too
            _fileMappings = _comodMain.Clone(_comodFiles.GlobalSettings.ParallelListOF_CustomAccrualImportLayout)

        Else

            Dim tMappings1 As ObsaTo.Core.Mappings = Nothing, tMappings2 As ObsaTo.Core.Mappings = Nothing
            ' In this branch IsDirty is False, so the last argument is always True here.
            ReadMappingsAPI2_0(Me, Cloud.Session.modSession.Username, tMappings1, tMappings2, Not IsDirty)

            _fileMappings = _comodMain.Clone(_comodFiles.GlobalSettings.ListOF_CustomAccrualImportLayout)

        End If

        LoadMybSettings()

        ' The clear button shows only when a debugger is attached or the user is a system
        ' engineer.
        Me.btncleargenericlist.Visible = (Debugger.IsAttached Or _comodFiles.Access.IsSystemEngineer)

    End Sub

    Private Sub LoadMybSettings()

        ' A missing MYOB block is created empty so the clones below always have a source object.
        If _globalSettings.MYOB Is Nothing Then

            _globalSettings.MYOB = New MyobSettings()

        End If

        _Mappings = _comodMain.Clone(_globalSettings.MYOB.Mappings)
        _accrualMappings = _comodMain.Clone(_globalSettings.MYOB.AccrualMappings)

        ' Any exception, such as there being no first site, leaves the batch filter as an empty
        ' string.
        Try
            Me._batchFilter = _comodFiles.GarviDex.Sites(0).SiteName
        Catch
            Me._batchFilter = ""
        End Try

        PopulateBatchComboBox()

        LoadPayGroups()

        PopulateAccrualGrid()

        BuildPayrollFormatList()

    End Sub

    Private Sub BuildPayrollFormatList()

        Dim ProfileNames As Collections.Generic.List(Of System.Collections.Generic.KeyValuePair(Of String, WelroDex.modEnums.enmPayrollFormat)) = New Collections.Generic.List(Of System.Collections.Generic.KeyValuePair(Of String, WelroDex.modEnums.enmPayrollFormat))

        ' ToString on an enum gives its name, so the current format is keyed by name, as are the
        ' layout entries added below.
        Dim ProfileName As String = Me._payrollFormat.ToString

        ProfileNames.Add(New KeyValuePair(Of String, enmPayrollFormat)(ProfileName, Me._payrollFormat))

        ' Each layout's ProfileName is compared with every enum name, so only names that match a
        ' format are added. KeyValuePair equality compares both key and value, so a layout naming
        ' the current format, or a repeated name, adds nothing new.
        If Me._fileMappings.Count > 0 Then

            For i As Integer = 0 To Me._fileMappings.Count - 1

                Dim tProfileName As String = Me._fileMappings(i).ProfileName

                For Each tCycledPayrollFormat As WelroDex.modEnums.enmPayrollFormat In [Enum].GetValues(GetType(WelroDex.modEnums.enmPayrollFormat))
                    If tCycledPayrollFormat.ToString = tProfileName Then
                        Dim tItem As New KeyValuePair(Of String, enmPayrollFormat)(tProfileName, tCycledPayrollFormat)
                        If Not ProfileNames.Contains(tItem) Then
                            ProfileNames.Add(tItem)
                        End If
                    End If
                Next

            Next

        End If

        ' Clearing the source and members first lets a repeat call rebind the new list. The combo
        ' then shows each pair's Key (the format name, as layouts store ProfileName) and
        ' SelectedValue is the pair's format.
        Me.cmbPayrollFormat.DataSource = Nothing
        Me.cmbPayrollFormat.DisplayMember = ""
        Me.cmbPayrollFormat.ValueMember = ""

        Me.cmbPayrollFormat.DataSource = ProfileNames
        Me.cmbPayrollFormat.DisplayMember = "Key"
        Me.cmbPayrollFormat.ValueMember = "Value"

        ' Index 0 is always the current format, since it was added first.
        Me.cmbPayrollFormat.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Returns distinct site names whose PayGroupBatch equals sPG, in site order, or an empty list
    ''' when none match.
    ''' </summary>
    Public Function GetSiteNamesForBatch(ByVal sPG As String) As List(Of String)

        Dim Profiles As New List(Of String)

        With _comodFiles.GarviDex.Sites

            For i As Integer = 0 To .Count - 1

                If .Item(i).PayGroupBatch = sPG Then
                    If Not Profiles.Contains(.Item(i).SiteName) Then
                        Profiles.Add(.Item(i).SiteName)
                    End If
                End If

            Next

        End With

        Return Profiles

    End Function

    Private Sub PopulateBatchComboBox()

        Dim lBatchNames As List(Of String) = _comodFiles.GarviDex.GetPayGroupBatchNames

        Dim PayGroupBatches As List(Of String)

        ' Collects the batch of every layout so that, with unset batches checked, batches already
        ' used by a layout can be left out.
        With Me._fileMappings

            PayGroupBatches = New List(Of String)

            For lngindex As Integer = 0 To .Count - 1

                PayGroupBatches.Add(.Item(lngindex).PayGroupBatch)

            Next

        End With

        Me.cmbBatches.Items.Clear()

        ' With no batch names the panel is hidden and the combo stays empty.
        If lBatchNames.Count = 0 Then

            Me.pnlBatches.Visible = False

            Return

        End If

        For Each itemName As String In lBatchNames

            ' For a centralised bureau at the bureau location that uses pay group batches or MYOB
            ' by site, pay groups are loaded once per batch name.
            If _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                If _comodFiles.GarviDex.UsePayGroupBatches OrElse _comodFiles.GarviDex.MYOBBySite Then
                    LoadPayGroups(itemName)
                End If
            End If

            ' Unchecked, every batch is listed only when the current pay group is
            ' site-location-wide. Checked, only unused batches are listed, e.g. names A and B with
            ' one layout on A list only B.
            If _comodFiles.Groups.GetPayGroupAt(Now).SiteLocationWide And Not Me.chkUnsetBatches.Checked Then
                Me.cmbBatches.Items.Add(itemName)
            ElseIf Me.chkUnsetBatches.Checked Then
                If Not PayGroupBatches.Contains(itemName) Then
                    Me.cmbBatches.Items.Add(itemName)
                End If
            End If

        Next

        ' Selects the first batch so the combo never starts with no selection while it has items.
        If Me.cmbBatches.Items.Count > 0 Then
            Me.cmbBatches.SelectedIndex = 0
        End If

    End Sub

    ''' <summary>
    ''' Shared lookup of message text by numeric id from the string table.
    ''' </summary>
    Friend Shared Function GetResourceText(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function
End Class
End Namespace
