' Restyles the inherited staff roster form and adds buttons that open search, cross-store detail
' and payroll export dialogs, plus overrides of the base form's column sizing, global staff update
' and export-button visibility hooks. The export and cross-store dialogs receive the store ID
' currently chosen in cboStore, or an empty string when nothing is selected. The hide-rate
' checkbox refreshes the staff list and saves its state into location options. The main panel gets
' a rounded region and outline on both Paint and Resize, with the outline colour chosen by
' ENABLE_REBRAND.
Imports WelroDex
Imports WelroDex.NewLook.Colours
Imports WelroDex.StaffUtilsv2_0

Namespace RosterForms3
Partial Friend Class NewLookStaffForm
    Inherits StaffRoster.StaffListForm

#Region "Properties - Public"
    Public ReadOnly Property IsReady() As Boolean
        Get
            Return IsInitialized
        End Get
    End Property
#End Region

#Region "Procedures - Public"
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Public Sub ApplyRebrandColours()

        Me.BackColor = REBRAND_BG
        Me.pnlTop.BackColor = REBRAND_MAGENTA
        pnlBelowTop.BackColor = REBRAND_MAGENTA

        lvwNewLookStaff.BackColor = REBRAND_BG
    End Sub

    ''' <summary>
    ''' Scans the store combo in order and selects the first item whose StoreID equals the given
    ''' string; when no item matches, it falls back to the first item.
    ''' </summary>
    Public Sub SelectStoreByName(ByVal lngID As String)
        For intCnt As Integer = 0 To cboStore.Count - 1
            If CType(cboStore.KeyValue(intCnt), StoreItem).StoreID = lngID Then
                cboStore(False) = intCnt
                Exit Sub
            End If
        Next intCnt

        'Default (Empty):
        cboStore.SelectFirstItem(False)
    End Sub

#End Region

#Region "Procedures Overridden - Protected"
    Protected Overrides Sub SizeStaffListColumns()
        lvwNewLookStaff.AutoSizeCols()
    End Sub

    Protected Overrides Sub UpdateGlobalStaff()
        ' Publishes the full AllStaff list, not ActiveStaff, through the shared _comodFiles
        ' object.
        _comodFiles.StaffAPI = _comodMain.Clone(Of ObsaTo.Core.StaffList)(AllStaff)
    End Sub

#End Region

#Region "Events - *** ENABLED ***"
    Private Sub pnlMain_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles pnlMain.Paint
        modNewControls.SetRoundedRegion(pnlMain, 16)
        ' AutoScrollPosition is zero or negative when scrolled, so shifting by it makes the
        ' outline follow the panel's scrolled content.
        e.Graphics.TranslateTransform(pnlMain.AutoScrollPosition.X, pnlMain.AutoScrollPosition.Y)
        ' Rebrand draws a magenta outline and returns early; otherwise the outline is light grey
        ' (229, 229, 229).
        If ENABLE_REBRAND Then
            modNewControls.DrawRoundedRectangle(pnlMain, e.Graphics, REBRAND_MAGENTA, 16)
            Return
        End If
        modNewControls.DrawRoundedRectangle(pnlMain, e.Graphics, Color.FromArgb(255, 229, 229, 229), 16)
    End Sub

    Private Sub pnlMain_Resize(sender As Object, e As System.EventArgs) Handles pnlMain.Resize

        ' Resize supplies no Graphics, so one is created from the panel handle; the Finally block
        ' disposes it on every path, including the early Exit Sub.
        Dim gpxScreen As System.Drawing.Graphics = System.Drawing.Graphics.FromHwnd(pnlMain.Handle)
        Try
            modNewControls.SetRoundedRegion(pnlMain, 16)

            If ENABLE_REBRAND Then
                modNewControls.DrawRoundedRectangle(pnlMain, gpxScreen, REBRAND_MAGENTA, 16)
                Exit Sub
            End If
            modNewControls.DrawRoundedRectangle(pnlMain, gpxScreen, Color.FromArgb(255, 229, 229, 229), 16)

        Finally
            If gpxScreen IsNot Nothing Then
                gpxScreen.Dispose()
            End If

        End Try

    End Sub

    Private Sub nlbtnSearch_Click(sender As Object, e As System.EventArgs) Handles nlbtnSearch.Click
        'Search Staff:
        Dim frmSearchResults As New frmNewLookStaffSearch
        frmSearchResults.ShowDialog(Me)

    End Sub

    Private Sub NewLookStaffForm_Load(sender As Object, e As System.EventArgs)
        'If CentralisedPayrollBureau and this is the payroll bureau:
        Me.nlbtnSearch.Visible = If(_comodFiles.GarviDex.CentralisedPayrollBureau = True _
                                        AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau = True _
                                        , True _
                                        , _comodFiles.Access.Sites.Count > 0)

        ' The handler is detached while restoring the saved value, so setting Checked does not
        ' refresh the list or write the settings straight back.
        If nchkHideRate.Visible Then
            'Restore Settings:
            RemoveHandler nchkHideRate.CheckedChanged, AddressOf OnHideRateChanged

            Me.nchkHideRate.Checked = _comodFiles.LocOpts.Roster.HideBaseRate

            AddHandler nchkHideRate.CheckedChanged, AddressOf OnHideRateChanged
        End If
    End Sub

    Private Sub nlbtnShowCrossStoreDetails_Click(sender As Object, e As System.EventArgs) Handles nlbtnShowCrossStoreDetails.Click

        Dim strStoreID As String
        ' An index of -1 means no store is selected, so the dialog gets an empty store ID.
        If cboStore(False) <> -1 Then
            strStoreID = CType(cboStore.SelectedKey, StoreItem).StoreID
        Else
            strStoreID = ""
        End If
        Dim frmCrossStoreDetails As New frmNewLookStaffShowCrossStoreDetails(modAPIStaffv2_0.ConvertToclStaffForPrinting(AllStaff), strStoreID)
        frmCrossStoreDetails.ShowDialog(Me)
    End Sub

    Public Sub OnHideRateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nchkHideRate.CheckedChanged
        ' The list is refreshed first; options are then re-read before only HideBaseRate is
        ' changed and written, so the other saved values come from the fresh read.
        PopulateStaffList("", "", False)

        'Save Settings:
        _comodSerialise.ReadLocOpts(Me.ParentForm, "", "")
        _comodFiles.LocOpts.Roster.HideBaseRate = nchkHideRate.Checked
        _comodSerialise.WriteLocOpts(Me.ParentForm)
    End Sub

    Private Sub nbtExportForPayroll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nbtExportForPayroll.Click

        Dim strStoreID As String
        If cboStore(False) <> -1 Then
            strStoreID = CType(cboStore.SelectedKey, StoreItem).StoreID
        Else
            strStoreID = ""
        End If

        ' Both ActiveStaff and AllStaff go to the export dialog, together with the payroll format,
        ' the MYOB global setting and the selected store ID.
        Dim frmExportForPayroll As New frmNewLookExportForPayroll(_comodFiles.GarviDex.PayrollFormat, _comodFiles.GlobalSettings.MYOB, _
                                                                    ActiveStaff, _
                                                                    AllStaff, _
                                                                    strStoreID)
        frmExportForPayroll.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' The bureau location in centralised mode shows the button when the settings read from the API
    ''' have a non-empty Flare key and staff onboarding is enabled. Every other location shows it
    ''' only with a local Flare key, onboarding enabled and centralised mode off, so a non-bureau
    ''' site in centralised mode never sees it.
    ''' </summary>
    Protected Overrides Sub ShowExportForPayroll()

        If _comodFiles.GarviDex.CentralisedPayrollBureau = True Then

            If _comodFiles.GarviDex.ThisLocationIsPayrollBureau = True Then
                'Viewing from the payroll bureau, so use the settings read from the API:
                Dim lsset As New clGarviDexSettings
                _comodSerialise.ReadGarviDexSettingsFromAPI(Me, GetUsernameForStore(), lsset, True, False, False)
                nbtExportForPayroll.Visible = If(lsset IsNot Nothing _
                                                 AndAlso lsset.Flare.APIKey <> "" _
                                                 , _comodFiles.SiteSettings.StaffOnboardingEnabled _
                                                 , False)
                Exit Sub
            End If

        End If

        nbtExportForPayroll.Visible = If(_comodFiles.GarviDex.Flare.APIKey <> "" _
                                         AndAlso _comodFiles.SiteSettings.StaffOnboardingEnabled _
                                         AndAlso _comodFiles.GarviDex.CentralisedPayrollBureau = False _
                                         , True _
                                         , False)

    End Sub

#End Region

End Class
End Namespace
