' Edits the store map held in lvwMap. Each row keeps a location or prefix in its text, the store's
' full name in sub-item 1, the prefix in sub-item 2 and the site name in its Tag. The Shown
' handler fills the rows from Mappings.StoreMapping, and Add and Edit open an edit dialog that is
' handed this form. The public Ext methods add or rewrite a row in that same layout. OK checks the
' rows against GarviDex.Sites, reads the current mappings or parallel through the API, rebuilds
' the StorePrefix table from every row, writes it back and closes. Export saves the rows as a CSV
' file.
Imports ObsaTo.Core
Namespace WelroDex
Public Class frmStoreMap
    ''' <summary>
    ''' These four are used only in btnOK_Click, which passes them to the API read call and then
    ''' dereferences them, so it relies on that call to fill them.
    ''' </summary>
    Private CurrentMappings As ObsaTo.Core.Mappings
    Private NewMappings As ObsaTo.Core.Mappings
    Private NewParallel As ObsaTo.Core.Parallel
    Private CurrentParallel As ObsaTo.Core.Parallel
    ''' <summary>
    ''' RunningParallel chooses whether OK reads and writes the parallel pair or the normal mappings
    ''' pair, and PayrollFormat sets the column headers and is passed to the classic edit dialog.
    ''' </summary>
    Public RunningParallel As Boolean = False
    Public PayrollFormat As modEnums.enmPayrollFormat
    ''' <summary>
    ''' This must be set before the form is shown, because Shown reads Mappings.StoreMapping and the
    ''' parameterless constructor leaves this field Nothing.
    ''' </summary>
    Public Mappings As clGlobalSettings

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Public Sub New(ByVal RunningParallel As Boolean, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Me.RunningParallel = RunningParallel
        Me.PayrollFormat = PayrollFormat
        Me.Mappings = Mappings

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' The loop walks backwards, so RemoveAt(i) only shifts rows that have already been
        ' visited, and the inner loop over 0 to i-1 still sees the rows it expects.
        Dim LastTopIndex As Integer = lvwMap.Items.Count - 1
        Dim PrevLoc As String
        For i = LastTopIndex To 0 Step -1
            PrevLoc = lvwMap.Items(i).Text
            Dim SiteIndex As Integer = CInt(GarviDex.Sites.IndexOf(lvwMap.Items(i).Tag))

            ' The Tag holds the site name. A row whose store is no longer in GarviDex.Sites is
            ' dropped silently rather than blocking the save.
            If SiteIndex = -1 Then
                ' The row leaves the view at once, so it stays gone even if a later fortnight
                ' check aborts the save.
                lvwMap.Items.RemoveAt(i)
            Else
                ' Each row is compared only with earlier rows that have the same text. For
                ' example, rows 0 and 1 both reading "X", with sites flagged True and False for
                ' ProcessOnAlternateFortnights, stop the save at i = 1, i2 = 0, and nothing is
                ' written.
                For i2 = 0 To i - 1
                    If lvwMap.Items(i2).Text = PrevLoc Then
                        Dim OtherIndex As Integer = CInt(GarviDex.Sites.IndexOf(lvwMap.Items(i2).Tag))
                        If OtherIndex <> -1 Then
                            If GarviDex.Sites(SiteIndex).ProcessOnAlternateFortnights <> GarviDex.Sites(OtherIndex).ProcessOnAlternateFortnights Then
                                MessageDialogs.MessageBoxCompat.ShowMessage(Me, GarviDex.Sites(SiteIndex).FullSiteName & " and " & GarviDex.Sites(OtherIndex).FullSiteName & " share a location but are processed on different fortnights.", MsgBoxStyle.OkOnly, Nothing)
                                Exit Sub
                            End If
                        End If
                    End If
                Next
            End If
        Next

        ' Runs only after every row has passed the checks, so a rejected OK never calls the API.
        If RunningParallel Then
            ReadParallelsAPI2_0(Me, Cloud.Session.modSession.Username, CurrentParallel, NewParallel, False, False)
        Else
            ReadMappingsAPI2_0(Me, Cloud.Session.modSession.Username, CurrentMappings, NewMappings, False)
        End If

        Dim q As Integer
        Dim p As Integer

        ' In this mode the stored value is the row's own text, which Shown filled from sm.Prefix,
        ' so the key's Location and the value are the same string. Otherwise the value comes from
        ' the prefix sub-item.
        If GarviDex.Custom.EnableFlareHRBulkStaffImport Then
            If RunningParallel Then
                ' StorePrefix is replaced with a new empty table, so the saved table holds only
                ' the rows still in the view, and rows deleted or dropped above disappear from it.
                ' Each key pairs the row text with the site name from its Tag.
                NewParallel.Mappings.StorePrefix = New APIDictionaryList(Of DBStoreMappingKey, String)
                q = lvwMap.Items.Count - 1
                For p = 0 To q
                    Dim mapDataKey As New DBStoreMappingKey
                    mapDataKey.Location = lvwMap.Items(p).Text
                    mapDataKey.SiteCode = CStr(lvwMap.Items(p).Tag)
                    NewParallel.Mappings.StorePrefix(mapDataKey) = lvwMap.Items(p).Text
                Next
                WriteParallelsAPI2_0(Me, Cloud.Session.modSession.Username, CurrentParallel, NewParallel, True)
            Else
                NewMappings.StorePrefix = New APIDictionaryList(Of DBStoreMappingKey, String)
                q = lvwMap.Items.Count - 1
                For p = 0 To q
                    Dim mapDataKey As New DBStoreMappingKey
                    mapDataKey.Location = lvwMap.Items(p).Text
                    mapDataKey.SiteCode = CStr(lvwMap.Items(p).Tag)
                    NewMappings.StorePrefix(mapDataKey) = lvwMap.Items(p).Text
                Next
                WriteMappingsAPI2_0(Me, Cloud.Session.modSession.Username, CurrentMappings, NewMappings, True)
            End If
        Else
            If RunningParallel Then
                NewParallel.Mappings.StorePrefix = New APIDictionaryList(Of DBStoreMappingKey, String)
                q = lvwMap.Items.Count - 1
                For p = 0 To q
                    Dim mapDataKey As New DBStoreMappingKey
                    mapDataKey.Location = lvwMap.Items(p).Text
                    mapDataKey.SiteCode = CStr(lvwMap.Items(p).Tag)
                    ' SubItems(2) depends on the column order built in Shown and ExtAddMapping:
                    ' text, store, then prefix.
                    NewParallel.Mappings.StorePrefix(mapDataKey) = lvwMap.Items(p).SubItems(2).Text
                Next
                WriteParallelsAPI2_0(Me, Cloud.Session.modSession.Username, CurrentParallel, NewParallel, True)
            Else
                NewMappings.StorePrefix = New APIDictionaryList(Of DBStoreMappingKey, String)
                q = lvwMap.Items.Count - 1
                For p = 0 To q
                    Dim mapDataKey As New DBStoreMappingKey
                    mapDataKey.Location = lvwMap.Items(p).Text
                    mapDataKey.SiteCode = CStr(lvwMap.Items(p).Tag)
                    NewMappings.StorePrefix(mapDataKey) = lvwMap.Items(p).SubItems(2).Text
                Next
                WriteMappingsAPI2_0(Me, Cloud.Session.modSession.Username, CurrentMappings, NewMappings, True)
            End If
        End If

        Me.Close()
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        If lvwMap.SelectedItems.Count = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "No item selected.", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        ' DefaultButton2 makes No the default answer. Only the first selected row is removed, even
        ' when several are selected.
        If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Are you sure you wish to delete the selected Store Map?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, Nothing) <> System.Windows.Forms.DialogResult.Yes Then Exit Sub
        lvwMap.SelectedItems(0).Remove()

    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Dim frmStoreMapEdit As frmStoreMapEdit
        ' CaptureInProgress picks the new-look dialog. The second argument is False here and True
        ' in EditSelectedMapping, which separates adding from editing.
        If AppSettings.ControlHelpers.CaptureInProgress = False Then
            frmStoreMapEdit = New frmStoreMapEdit(Me, False, Me.PayrollFormat)
        Else
            frmStoreMapEdit = New frmNewLookStoreMapEdit(Me, False)
        End If

        frmStoreMapEdit.ShowDialog(Me)
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here.
        frmStoreMapEdit.Dispose()
    End Sub

    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        If lvwMap.SelectedItems.Count = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "No item selected.", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        EditSelectedMapping()
    End Sub

    Private Sub EditSelectedMapping()
        Dim frmMap As frmStoreMapEdit
        If AppSettings.ControlHelpers.CaptureInProgress = False Then
            frmMap = New frmStoreMapEdit(Me, True, PayrollFormat)
        Else
            frmMap = New frmNewLookStoreMapEdit(Me, True)
        End If

        frmMap.ShowDialog(Me)
        frmMap.Dispose()

    End Sub

    Private Sub lvwMap_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwMap.DoubleClick
        ' A double-click acts only with exactly one row selected, while the Edit button accepts
        ' any non-empty selection.
        If lvwMap.SelectedItems.Count <> 1 Then
            Exit Sub
        End If

        EditSelectedMapping()
    End Sub

    Public Sub ExtAddMapping(ByVal MeridianLocation As String, ByVal Store As String, ByVal Prefix As String, ByVal SiteName As String)
        ' The location is upper-cased, and the sub-items follow the same order that btnOK_Click
        ' reads back.
        Dim lvr As ListViewItem = lvwMap.Items.Add(MeridianLocation.ToUpper)
        lvr.SubItems.Add(Store)
        lvr.SubItems.Add(Prefix)
        lvr.Tag = SiteName
    End Sub

    Public Sub ExtUpdateMapping(ByVal MeridianLocation As String, ByVal Store As String, ByVal Prefix As String, ByVal SiteName As String)
        ' It silently does nothing unless exactly one row is selected, so with several rows
        ' selected no row is changed.
        If lvwMap.SelectedItems.Count <> 1 Then
            Exit Sub
        End If

        With lvwMap.SelectedItems(0)
            .Text = MeridianLocation.ToUpper
            .SubItems(1).Text = Store
            .SubItems(2).Text = Prefix
            .Tag = SiteName
        End With
    End Sub

    Private Sub frmStoreMap_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub frmStoreMap_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' Stops here in the designer, where GarviDex and Mappings are not there to read.
        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then Exit Sub

        Dim PayFormat As modEnums.enmPayrollFormat
        PayFormat = Me.PayrollFormat

        ' TABS renames columns 0 and 2. LANDMARK renames column 0 to "File Code / Dept" when
        ' UsePayrollDept is set and to "File Code / Location" otherwise. Any other format keeps
        ' the designer headers.
        If PayFormat = modEnums.enmPayrollFormat.TABS Then
            lvwMap.Columns(0).Text = "Employee No."
            lvwMap.Columns(2).Text = "Prefix"
        Else
            If PayFormat = modEnums.enmPayrollFormat.LANDMARK Then
                lvwMap.Columns(0).Text = "File Code" & IIf(GarviDex.UsePayrollDept, " / Dept", " / Location")
            End If
        End If

        ' This overrides any column 0 header set above and widens that column by 30 pixels.
        If GarviDex.Custom.EnableFlareHRBulkStaffImport Then
            lvwMap.Columns(0).Text = "Prefix"
            lvwMap.Columns(0).Width = lvwMap.Columns(0).Width + 30
        End If

        ' A missing list becomes an empty one, so the loop below runs zero times and the view
        ' starts empty.
        If Mappings.StoreMapping Is Nothing Then
            Mappings.StoreMapping = New List(Of clGlobalSettings.clStoreMapping)
        End If

        Dim lI As Integer = Mappings.StoreMapping.Count - 1
        For i As Integer = 0 To lI
            Dim sm As clGlobalSettings.clStoreMapping = Nothing
            sm = Mappings.StoreMapping(i)
            Dim LocationText As String
            ' In this mode the first column shows the prefix and the prefix column is left blank,
            ' which matches how btnOK_Click reads rows back.
            If GarviDex.Custom.EnableFlareHRBulkStaffImport = False Then
                LocationText = sm.MeridianLocation
            Else
                LocationText = sm.Prefix
            End If
            Dim lvr As ListViewItem = lvwMap.Items.Add(LocationText)
            lvr.SubItems.Add(GarviDex.GetFullSiteName(sm.SiteName))
            lvr.SubItems.Add(If(GarviDex.Custom.EnableFlareHRBulkStaffImport = False, sm.Prefix, ""))
            lvr.Tag = sm.SiteName
        Next

        Dim frm As Form = Me
        ' Skinning and fitting happen after the rows are added, so the sizing takes the filled
        ' list into account.
        Helpers2.SkinModule.SkinFormAndFitScreen(frm, True)
    End Sub

    Private Sub btnExport_Click(sender As System.Object, e As System.EventArgs) Handles btnExport.Click
        Try
            Dim utils As New Utils
            Dim dt As System.Data.DataTable = utils.DTFromListView(lvwMap)

            Dim c1fg As New C1.Win.C1FlexGrid.C1FlexGrid
            ' With no fixed column there is no row-header column, so the CSV starts with data.
            ' IncludeFixedCells keeps the header row in the file.
            c1fg.Cols.Fixed = 0
            utils.LoadC1FromDataSource(Nothing, c1fg, dt, True, False)
            c1fg.AutoSizeCols()

            Dim SaveFIleDialog As New SaveFileDialog
            SaveFIleDialog.FileName = "BridaTo EmpNo Mappings Export.csv"
            If SaveFIleDialog.ShowDialog <> System.Windows.Forms.DialogResult.OK Then Exit Sub
            Try
                ' Any existing file is deleted first, and errors are ignored, for example when no
                ' file exists yet.
                My.Computer.FileSystem.DeleteFile(SaveFIleDialog.FileName)
            Catch ex As Exception
            End Try
            Try
                c1fg.SaveGrid(SaveFIleDialog.FileName, C1.Win.C1FlexGrid.FileFormatEnum.TextComma, C1.Win.C1FlexGrid.FileFlags.IncludeFixedCells)
            Catch ex As Exception

                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Unable to save the file : " & ex.Message, MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End Try
            If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "The Export was completed" & vbCrLf & "Do you want to view the file?", MsgBoxStyle.YesNo, "Open Exported File?") <> System.Windows.Forms.DialogResult.Yes Then Exit Sub
            ' Process.Start opens the CSV in whatever application the system associates with it.
            Process.Start(SaveFIleDialog.FileName)
        Catch ex As Exception

            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Unable to save the file : " & ex.Message, MsgBoxStyle.OkOnly, Nothing)

        End Try
    End Sub
End Class
End Namespace
