' Sets up a payroll export form that builds on the base payroll form and swaps several of its
' controls for nl-prefixed counterparts. The constructor enables or disables processing based on
' the session username, then fills the nssMain selector with three site-list entries.
' UpdateSiteListPanels then shows or hides panels and buttons by matching the current selection
' against those same three texts. FillStoreList and GetListOfGarviDexSiteIndicesForStatusCheck
' share _siteIndices, so a status check works on whatever indices were last stored.
Namespace WelroDex
Partial Public Class frmNewLookPayroll_API
    Inherits frmPayroll_API

    ''' <summary>
    ''' Starts as an empty list, so a status check that runs before FillStoreList gets no indices.
    ''' </summary>
    Dim _siteIndices As New System.Collections.Generic.List(Of Integer)
    Private _canLoadSites As Boolean = False

    Public Sub New()

        InitializeComponent()

        ' Only sessions whose username matches one of two string-table entries get processing
        ' disabled and a visible, unchecked chkNLEnableProcessing box. All other users have
        ' processing enabled and the box hidden.
        If Cloud.Session.modSession.Username = StringTable.StringTable.GetMessageText(183306) OrElse Cloud.Session.modSession.Username = StringTable.StringTable.GetMessageText(183326) Then
            Me.DisableProcessing = True
            Me.chkNLEnableProcessing.Checked = False
            Me.chkNLEnableProcessing.Visible = True
        Else
            Me.chkNLEnableProcessing.Checked = True
            Me.chkNLEnableProcessing.Visible = False
            Me.DisableProcessing = False
        End If

        ' Each call passes a base-form control first and its nl-prefixed counterpart second.
        AppSettings.ControlHelpers.ReplaceControl(Me.pnlProgress, Me.nlpProgress)
        AppSettings.ControlHelpers.ReplaceControl(Me.lblProcess, Me.nlbProcess)
        AppSettings.ControlHelpers.ReplaceControl(Me.pbrProgress, Me.npbProgress)
        AppSettings.ControlHelpers.ReplaceControl(Me.dtpEndingOn, Me.ndtEnding)
        AppSettings.ControlHelpers.ReplaceControl(Me.btnOutputPath, Me.nbtChangeOutputPath)

        If Not _comodFiles.GarviDex.FortnightlyTimesheet Then
            Me.nlbEnding.Text = StringTable.StringTable.GetMessageText(907976)
        End If

        If _comodFiles.GarviDex.RunningParallelPayrolls Then
            Me.nbtExportPartPeriod.Text = StringTable.StringTable.GetMessageText(908002)
        End If

        ' The order matters: UpdateSiteListPanels checks the selection against these same three
        ' message texts.
        Dim lstSiteLists As New System.Collections.Generic.List(Of String)

        lstSiteLists.Add(StringTable.StringTable.GetMessageText(908058))
        lstSiteLists.Add(StringTable.StringTable.GetMessageText(908094))
        lstSiteLists.Add(StringTable.StringTable.GetMessageText(908124))

        Me.nssMain.SetItems(lstSiteLists)

        Me.UpdateSiteListPanels()

        ' Set only after the selector is filled and the panels have their first state.
        _canLoadSites = True

        If modRebrand.ENABLE_REBRAND Then
            Me.UpdateBrandTheme()
        End If

    End Sub

    ''' <summary>
    ''' Public, so it can be called again; the constructor calls it only when ENABLE_REBRAND is set.
    ''' </summary>
    Public Sub UpdateBrandTheme()
        Me.BackColor = NewLook.Colours.modNewLookColours.REBRAND_BG
        Me.pnlTop.ForeColor = GetRebrandForeColour()
        Me.pnlTop.BackColor = GetRebrandMagentaColour()
        Me.pnlMain.BackColor = GetRebrandBackColour()
        Me.nlpMain.BackColor = GetRebrandBackColour()
        Me.pnlBelowTop.BackColor = GetRebrandMagentaColour()
        Me.nlpButtons1.BackColor = NewLook.Colours.modNewLookColours.REBRAND_MAGENTA
        Me.nlpButtons2.BackColor = NewLook.Colours.modNewLookColours.REBRAND_MAGENTA
        Me.nlpProcessed.BackColor = NewLook.Colours.modNewLookColours.REBRAND_BG
        Me.nlpNotSubmitted.BackColor = GetRebrandBackColour()
        Me.nlpReady.BackColor = NewLook.Colours.modNewLookColours.REBRAND_BG
        Me.nssMain.BackColor = GetRebrandBackColour()
        Me.nlvProcessed.BackColor = GetRebrandBackColour()
        Me.nlvNotSubmitted.BackColor = GetRebrandBackColour()
        Me.nlvReady.BackColor = GetRebrandBackColour()
        Me.nlbEnding.BackColor = GetRebrandBackColour()
        Me.nlbEnding.ForeColor = GetRebrandForeColour()
        Me.pbRefresh.ForeColor = GetRebrandForeColour()
    End Sub

    Private Sub PaintRefreshIcon(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pbRefresh.Paint
        If IsRebrandDarkModeEnabled() Then
            ' The drawing rectangle leaves a margin on each side. For a 100x30 box it is (1, 2,
            ' 98, 27). In dark mode the image comes from GetRefreshValue and is drawn with the
            ' white colour.
            ColorImaging.UiHelpers.DrawImageWithReplacedColor(e.Graphics, GetRefreshValue(), New Rectangle(1, 2, Me.pbRefresh.Width - 2, Me.pbRefresh.Height - 3), GetWhiteColor())
        Else
            ColorImaging.UiHelpers.DrawImageWithReplacedColor(e.Graphics, AppResources.ImageResources.refresh, New Rectangle(1, 2, Me.pbRefresh.Width - 2, Me.pbRefresh.Height - 3), GetBlackColour())
        End If
    End Sub

    Private Sub UpdateSiteListPanels()
        ' nssMain(False) returns the selected text. For example, a selection starting with the
        ' 908058 entry shows nlpReady, shows and checks nckSelectAll, keeps both button panels
        ' visible, and hides nlpProcessed, nbtUnprocess and nbtCompare.
        Me.nlpReady.Visible = Me.nssMain(False).StartsWith(StringTable.StringTable.GetMessageText(908058))
        Me.nlpNotSubmitted.Visible = Me.nssMain(False).StartsWith(StringTable.StringTable.GetMessageText(908094))
        Me.nckSelectAll.Visible = Me.nssMain(False).StartsWith(StringTable.StringTable.GetMessageText(908124)) OrElse Me.nssMain(False).StartsWith(StringTable.StringTable.GetMessageText(908058))
        Me.nckSelectAll.Checked = Me.nssMain(False).StartsWith(StringTable.StringTable.GetMessageText(908058))
        Me.nlpProcessed.Visible = Me.nssMain(False).StartsWith(StringTable.StringTable.GetMessageText(908124))

        If Me.nssMain(False).StartsWith(StringTable.StringTable.GetMessageText(908094)) Then
            Me.nlpButtons1.Visible = False
            Me.nlpButtons2.Visible = False
        Else
            Me.nlpButtons1.Visible = True
            Me.nlpButtons2.Visible = True
        End If

        If Me.nssMain(False).StartsWith(StringTable.StringTable.GetMessageText(908124)) Then
            Me.nbtUnprocess.Visible = True
            ' Compare is shown for MYOB, MYOB cloud or Xero on the main payroll. When parallel
            ' payrolls run, the same checks on the parallel payroll also show it.
            Me.nbtCompare.Visible = (_comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.MYOB) OrElse _comodMain.UsingMYOBCloud(False) OrElse _comodMain.UsingXero(False) OrElse (_comodFiles.GarviDex.RunningParallelPayrolls AndAlso (_comodFiles.GarviDex.ParallelPayrollFormat = modEnums.enmPayrollFormat.MYOB OrElse _comodMain.UsingMYOBCloud(True) OrElse _comodMain.UsingXero(True)))
        Else
            Me.nbtUnprocess.Visible = False
            Me.nbtCompare.Visible = False
        End If

        ' Warnings are rebuilt after every panel change, so they always match the current
        ' selection.
        Me.BuildPayrollWarnings()
    End Sub

    Protected Overrides Sub FillStoreList(ByVal GarviDexSiteIndices As System.Collections.Generic.List(Of Integer))
        ' Keeps the passed list itself rather than a copy, so later changes by the caller show up
        ' in status checks.
        _siteIndices = GarviDexSiteIndices
    End Sub

    Protected Overrides Function GetListOfGarviDexSiteIndicesForStatusCheck() As System.Collections.Generic.List(Of Integer)
        Return _siteIndices
    End Function

    Private _notSubmittedIds As New List(Of Integer)
    Private _notSubmittedSiteIds As New List(Of Integer)
    Private _pendingIds As New List(Of Integer)

End Class
End Namespace
