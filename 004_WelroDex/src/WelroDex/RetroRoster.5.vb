' Part of a roster form that shows staff against one or two week grids plus a staff grid. Loading
' and department filtering both freeze redraw on the week grids, run LoadRoster behind a modal
' progress dialog, then release the grids. A shared row-change handler keeps the three grids on
' the same staff code, guarded by the _isInitialized flag and by detaching the other grids'
' handlers while it moves them. Printing walks the week grids in order, one per week of the cycle,
' and previews each in landscape.
Imports WelroDex.Roster
Imports BridaToMySqlDb.DbAccess
Imports C1.Win.C1FlexGrid
Imports C1.C1Pdf
Imports C1.Win.C1Schedule
Imports C1.C1Schedule
Namespace WelroDex
Partial Public Class RetroRoster
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Grid on which the context menu was last opened; it is set only when that menu closes.
    ''' </summary>
    Private mainGrid As C1.Win.C1FlexGrid.C1FlexGrid
    ''' <summary>
    ''' Shared by every printed week, as is the footer font below; ReadOnly keeps either from being
    ''' replaced.
    ''' </summary>
    Private ReadOnly _printHeaderFont As New Font("Times New Roman", 14, FontStyle.Bold)
    Private ReadOnly _printFooterFont As New Font("Times New Roman", 8, FontStyle.Italic)

    ''' <summary>The key column of the week grids, which holds each row's staff code.</summary>
    Private Const C_VALUE As String = "<KeyColumn>"
    ''' <summary>Message 244 of the message titles: the loading progress title.</summary>
    Private Const MSG_000244 As Integer = 244
    ' Header and footer of a printed week.
    Private Const WEEK As String = "Week "
    Private Const NAME_DATE_LINE As String = "Printed "
    Private Const DATE_ymd As String = "yyyy-MM-dd"
    Private Const D_VBar As String = " |"

    ''' <summary>
    ''' Redraw of both week grids is suspended until the modal dialog returns, so LoadRoster can
    ''' refill them without repainting row by row.
    ''' </summary>
    Private Sub ShowLoadingProgress(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.grdWeek1.BeginUpdate()
        Me.grdWeek2.BeginUpdate()

        Dim pDlg As New ProgressDlg(GetMsgTitle(MSG_000244), AddressOf LoadRoster, False) 'Loading
        Helpers2.SkinModule.SkinFormAndFitScreen(pDlg, True)
        pDlg.ShowDialog()

        Me.grdWeek1.EndUpdate()
        Me.grdWeek2.EndUpdate()
    End Sub

    ''' <summary>
    ''' Shared RowColChange handler of grdWeek1, grdWeek2 and grdStaff. When _isInitialized is
    ''' already True, the call comes from this handler moving another grid, so it exits to stop a
    ''' cascade.
    ''' </summary>
    Public Sub GrdCommon_RowColChange(ByVal sender As Object, ByVal e As System.EventArgs)
        If _isInitialized Then Exit Sub

        ' Reads the sender's current-row value in the key column by late binding, so the same line
        ' works for whichever grid raised the event.
        Dim sCode As String = CStr(CallByName(sender, StringTable.StringTable.GetMessageText(183668), CallType.Method, CallByName(sender, StringTable.StringTable.GetMessageText(1000300), CallType.Get), C_VALUE))
        _isInitialized = True

        Dim senderName As Object = sender.name
        Dim r As Integer

        If senderName = grdWeek1.Name Then

            ' The other grids' handlers are detached while their rows are set and reattached
            ' afterwards, so setting Row here raises no nested sync.
            RemoveHandler grdWeek2.RowColChange, AddressOf GrdCommon_RowColChange
            RemoveHandler grdStaff.RowColChange, AddressOf GrdCommon_RowColChange

            ' FindRow searches from row 0 for a whole-cell, case-insensitive match of the code,
            ' without wrapping. TopRow scrolls the match to the top and Row selects it. For
            ' example, selecting code A12 in week 1 moves week 2 and the staff grid to their A12
            ' rows.
            r = grdWeek2.FindRow(sCode, 0, grdWeek2.Cols(C_VALUE).Index, False, True, False)
            grdWeek2.TopRow = r
            grdWeek2.Row = r
            r = grdStaff.FindRow(sCode, 0, grdStaff.Cols(C_VALUE).Index, False, True, False)
            grdStaff.TopRow = r
            grdStaff.Row = r

            AddHandler grdWeek2.RowColChange, AddressOf GrdCommon_RowColChange
            AddHandler grdStaff.RowColChange, AddressOf GrdCommon_RowColChange

        ElseIf senderName = grdWeek2.Name Then

            RemoveHandler grdWeek1.RowColChange, AddressOf GrdCommon_RowColChange
            RemoveHandler grdStaff.RowColChange, AddressOf GrdCommon_RowColChange

            r = grdWeek1.FindRow(sCode, 0, grdWeek1.Cols(C_VALUE).Index, False, True, False)
            grdWeek1.TopRow = r
            grdWeek1.Row = r
            r = grdStaff.FindRow(sCode, 0, grdStaff.Cols(C_VALUE).Index, False, True, False)
            grdStaff.TopRow = r
            grdStaff.Row = r

            AddHandler grdWeek1.RowColChange, AddressOf GrdCommon_RowColChange
            AddHandler grdStaff.RowColChange, AddressOf GrdCommon_RowColChange

        ElseIf senderName = grdStaff.Name Then

            RemoveHandler grdWeek1.RowColChange, AddressOf GrdCommon_RowColChange
            RemoveHandler grdWeek2.RowColChange, AddressOf GrdCommon_RowColChange

            r = grdWeek1.FindRow(sCode, 0, grdWeek1.Cols(C_VALUE).Index, False, True, False)
            grdWeek1.TopRow = r
            grdWeek1.Row = r
            r = grdWeek2.FindRow(sCode, 0, grdWeek2.Cols(C_VALUE).Index, False, True, False)
            grdWeek2.TopRow = r
            grdWeek2.Row = r

            AddHandler grdWeek1.RowColChange, AddressOf GrdCommon_RowColChange
            AddHandler grdWeek2.RowColChange, AddressOf GrdCommon_RowColChange
        End If

        ' Cleared last, so the next user-driven row change is synced again.
        _isInitialized = False
    End Sub

    Private Sub PrintRoster(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim wage1 As Integer
        Dim wage2 As Integer
        Dim weekCount As Integer
        Dim grd As C1FlexGrid
        Dim wkp2 As String
        Dim footerText As String

        weekCount = 1
        Dim pd As New PrintDialog
        ' Cancelling the print dialog prints nothing.
        If pd.ShowDialog() <> DialogResult.OK Then Exit Sub
        ' A 7-day cycle prints only week 1. Any other length prints both grids; for example, 14
        ' gives weekCount 2 and prints "Week 1" then "Week 2".
        If _cycleLength = 7 Then weekCount = 1 Else weekCount = 2
        wage2 = weekCount

        wage1 = 1
        While wage1 <= wage2
            grd = If(wage1 = 1, grdWeek1, grdWeek2)
            grd.PrintParameters.PrintDocument.PrinterSettings = pd.PrinterSettings
            ' The last column is hidden only while printing and is shown again after PrintGrid
            ' returns.
            grd.Cols(grd.Cols.Count - 1).Visible = False
            grd.PrintParameters.HeaderFont = _printHeaderFont
            grd.PrintParameters.FooterFont = _printFooterFont
            ' The footer reads "Printed " plus today's date as yyyy-MM-dd and a bar, and it is
            ' rebuilt for each week.
            footerText = NAME_DATE_LINE & Format(Now, DATE_ymd) & D_VBar
            grd.PrintParameters.Footer = footerText
            wkp2 = WEEK & wage1.ToString()
            grd.PrintParameters.Header = wkp2
            grd.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
            ' Margins are in hundredths of an inch, giving 0.4 inch on the left and 0.5 inch on
            ' top.
            grd.PrintParameters.PrintDocument.DefaultPageSettings.Margins.Left = 40
            grd.PrintParameters.PrintDocument.DefaultPageSettings.Margins.Top = 50
            grd.PrintParameters.PrintDocument.DefaultPageSettings.Landscape = True
            ' The header and footer are passed again here. A preview dialog opens for each week,
            ' fitted to the page width.
            grd.PrintGrid(WEEK & wage1.ToString(), PrintGridFlags.FitToPageWidth Or PrintGridFlags.ShowPreviewDialog, wkp2, footerText)
            grd.Cols(grd.Cols.Count - 1).Visible = True
            grd = Nothing
            wage1 += 1
        End While

    End Sub

    Private Sub ApplySkin(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
    End Sub

    Private Sub ToggleWeekSplitter(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.SplitContWeeks.Panel2Collapsed = Not Me.SplitContWeeks.Panel2Collapsed
    End Sub

    Private Sub ToggleWeekPanel(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.SplitContWeeks.Panel1Collapsed = Not Me.SplitContWeeks.Panel1Collapsed
    End Sub

    Private Sub OnDeptChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Reloads using the combo box's current text.
        FilterRoster(cmbDepts.Text)
    End Sub

    ''' <summary>
    ''' Uses the same freeze, progress dialog and LoadRoster path as ShowLoadingProgress.
    ''' </summary>
    Public Sub FilterRoster(ByVal DeptName As String)
        grdWeek1.BeginUpdate()
        grdWeek2.BeginUpdate()

        Dim pDlg As New ProgressDlg(GetMsgTitle(MSG_000244), AddressOf LoadRoster, False) 'Loading
        Helpers2.SkinModule.SkinFormAndFitScreen(pDlg, True)
        pDlg.ShowDialog()

        grdWeek1.EndUpdate()
        grdWeek2.EndUpdate()
    End Sub

    ''' <summary>
    ''' Runs as the context menu closes. CType throws if the menu's source control is not a
    ''' C1FlexGrid.
    ''' </summary>
    Private Sub CaptureGridOnClosing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        mainGrid = CType(cxtMenu.SourceControl, C1FlexGrid)
    End Sub

End Class
End Namespace
