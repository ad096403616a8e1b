' Keeps a report form's page-break check boxes, column context menus and grid grouping in step,
' and sets the form up when it loads. When the group control raises GroupsChanged, GridActions
' updates its grouped columns first. SetCheckBoxes then rebuilds one check box per group, and
' UpdateCols rebuilds the menus. Ticking a box edits GridActions.PageBreaks and runs the same
' rebuild. The shared Loading flag stops UpdateCols from running while the form is still being set
' up.
Imports WelroDex.clsBridato
Imports ObsaTo
Imports WelroDex._comodFiles
Imports WelroDex.clDBAccess.clFromExcel
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Report
Imports C1.Win.C1Chart
Imports C1.Win.C1SuperTooltip
Imports System.Runtime.Serialization.Formatters.Binary

Namespace WelroDex
Partial Public Class frmRGBaseReport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The box's Tag holds the group name set at creation. Ticking either flags the existing
    ''' PageBreaks entry or creates one through addColumn and flags the returned object. Unticking
    ''' only clears the flag, so the entry stays in PageBreaks.
    ''' </summary>
    Public Sub GroupCheckChanged(sender As Object, e As EventArgs)
        Dim ctl = sender.Tag
        If CType(sender, CheckBox).Checked Then
            If GridActions.PageBreaks.ContainsKey(CStr(ctl)) Then
                GridActions.PageBreaks(CStr(ctl)).PageBreak = True
            Else
                GridActions.addColumn(CStr(ctl), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).PageBreak = True
            End If
        Else
            If GridActions.PageBreaks.ContainsKey(CStr(ctl)) Then
                GridActions.PageBreaks(CStr(ctl)).PageBreak = False
            End If
        End If
        ' The customisation is recorded before the boxes and menus are rebuilt, so the rebuild
        ' reflects the new page-break state.
        Customised(sender, FlexGroupControl.eCustomisationAction.GroupChange)
        DoPageBreakCheckBoxes()
        UpdateCols(sender, _ReportGroup.Groups)
        AddColToMenu(PageBreakToolStripMenuItem, GridActions.PageBreaks)
    End Sub

    ''' <summary>
    ''' Rebuilds the panel in two passes. The first pass puts back one box per grouped column, in
    ''' GroupedColumns order, reusing an existing box where one exists. The second pass re-adds any
    ''' held box that is not yet placed, so boxes for groups that are no longer grouped stay
    ''' visible. In both passes, Checked follows whether PageBreaks has that name as a key.
    ''' </summary>
    Public Sub DoPageBreakCheckBoxes()
        Dim ChkBxHolder As New clUnSortedList(Of String, CheckBox)
        For Each Ctl As Object In _fppagebreaks.Controls
            If TypeOf Ctl Is CheckBox Then
                If Ctl.Tag IsNot Nothing Then
                    Dim Nme As String = Ctl.Tag
                    ' The handler is detached before Checked is reassigned. Otherwise setting
                    ' Checked would raise GroupCheckChanged, which calls this method again.
                    RemoveHandler CType(Ctl, CheckBox).CheckedChanged, AddressOf GroupCheckChanged
                    ChkBxHolder.Add(Nme, CType(Ctl, CheckBox))
                End If
            End If
        Next
        ' Clear only takes the boxes off the panel; the boxes held in ChkBxHolder are re-added
        ' below.
        _fppagebreaks.Controls.Clear()
        For Each GroupKey As String In GridActions.GroupedColumns.Keys
            ' Trimmed so that a padded key still matches the Tag of an existing box.
            Dim GroupName As String = Trim(GroupKey)
            If ChkBxHolder.ContainsKey(GroupName) Then
                Dim UpTo = ChkBxHolder.Keys.IndexOf(GroupName)
                If UpTo >= 0 Then
                    ' The IndexOf test keeps the same box from being added twice if a name
                    ' repeats.
                    If _fppagebreaks.Controls.IndexOf(ChkBxHolder.Values(UpTo)) < 0 Then
                        Dim ExistingCheck As CheckBox = ChkBxHolder.Values(UpTo)
                        ExistingCheck.Checked = GridActions.PageBreaks.Keys.Contains(GroupName)
                        AddHandler ExistingCheck.CheckedChanged, AddressOf GroupCheckChanged
                        _fppagebreaks.Controls.Add(ChkBxHolder.Values(UpTo))
                    End If
                End If
            Else
                Dim NewCheck As New CheckBox
                With NewCheck
                    .Padding = New Padding(5, 1, 1, 1)
                    .Text = GroupName
                    .Checked = GridActions.PageBreaks.Keys.Contains(GroupName)
                    .Name = "Page End @:" & GroupName.Replace(CStr(ResolveObjectByIndex(4832)), StringResources2.StringTable.GetMessageText(25222))
                    .Tag = GroupName
                    .Enabled = True
                    .ForeColor = Color.FromKnownColor(KnownColor.ControlText)
                    .BackColor = Color.FromKnownColor(KnownColor.ButtonFace)
                    AddHandler .CheckedChanged, AddressOf GroupCheckChanged
                    ' The new box goes into the holder and onto the panel, so the second pass
                    ' finds it already placed and skips it.
                    ChkBxHolder.Add(.Name, NewCheck)
                End With
                _fppagebreaks.Controls.Add(NewCheck)
            End If
        Next
        For Each HolderKey As String In ChkBxHolder.Keys
            Dim HolderName As String = Trim(HolderKey)
            If ChkBxHolder.ContainsKey(HolderName) Then
                Dim Idx = ChkBxHolder.Keys.IndexOf(HolderName)
                If Idx >= 0 Then
                    If _fppagebreaks.Controls.IndexOf(ChkBxHolder.Values(Idx)) < 0 Then
                        Dim HeldCheck As CheckBox = ChkBxHolder.Values(Idx)
                        HeldCheck.Checked = GridActions.PageBreaks.Keys.Contains(HolderName)
                        AddHandler HeldCheck.CheckedChanged, AddressOf GroupCheckChanged
                        _fppagebreaks.Controls.Add(ChkBxHolder.Values(Idx))
                    End If
                End If
            Else
                Dim AddedCheck As New CheckBox
                AddedCheck.Text = HolderName
                AddedCheck.Checked = GridActions.PageBreaks.Keys.Contains(HolderName)
                AddedCheck.Name = "Page End @:" & HolderName.Replace(StringResources2.StringTable.GetMessageText(4832), CStr(ResolveObjectByIndex(25222)))
                AddedCheck.Tag = HolderName
                AddedCheck.Enabled = True
                AddedCheck.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
                AddedCheck.BackColor = Color.FromKnownColor(KnownColor.ButtonFace)
                AddHandler AddedCheck.CheckedChanged, AddressOf GroupCheckChanged
                _fppagebreaks.Controls.Add(AddedCheck)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Matches the GroupsChanged signature so it can be attached as a handler; the CSV of groups is
    ''' not used.
    ''' </summary>
    Public Sub SetCheckBoxes(Sender As Object, gcsv As String)
        DoPageBreakCheckBoxes()
    End Sub

    ''' <summary>
    ''' Handles GroupsChanged (and a page-break tick): the column menus are rebuilt and the grouped
    ''' columns resized for the new grouping. Nothing is done while the form is still loading.
    ''' </summary>
    Public Sub UpdateCols(ByVal Sender As Object, ByVal GroupsAsCsv As String)
        If Loading Then Exit Sub
        LoadContextMenu()
        ReportGridLoaded()
    End Sub

    ''' <summary>
    ''' Refills the unhide and page-break menus, then passes the numeric-action columns three times,
    ''' once each for Total, Average and Count, with no target menu item.
    ''' </summary>
    Public Sub LoadContextMenu()
        AddColToMenu(UnhideToolStripMenuItem, GridActions.HiddenColumns)
        AddColToMenu(PageBreakToolStripMenuItem, GridActions.PageBreaks)
        AddColToMenu(Nothing, GridActions.NumericActionColumns(Nothing), clGRidActions.ClColumnProperties.ecolNumericActions.Total)
        AddColToMenu(Nothing, GridActions.NumericActionColumns(Nothing), clGRidActions.ClColumnProperties.ecolNumericActions.Average)
        AddColToMenu(Nothing, GridActions.NumericActionColumns(Nothing), clGRidActions.ClColumnProperties.ecolNumericActions.Count)
    End Sub

    ''' <summary>
    ''' The starting Location is kept in PendingState before the form is moved up by 1000 pixels.
    ''' </summary>
    Private Sub frmRGBaseReport_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Loading = True
        PendingState = Me.Location
        Me.Top = Me.Top - 1000
        SetC1TabPageControlsToTransparent(Me)
        Me.MaximizedBounds = My.Computer.Screen.WorkingArea
        Me.Text = _reportInfo.ReportTitle
        _fppagebreaks.Controls.Clear()
        ShowProgress(False)
        ' Delegates run in the order they are added. GridActions therefore updates GroupedColumns
        ' before SetCheckBoxes reads it and before UpdateCols rebuilds the menus.
        AddHandler _ReportGroup.GroupsChanged, AddressOf GridActions.GroupsChanged
        AddHandler _ReportGroup.GroupsChanged, AddressOf SetCheckBoxes
        AddHandler _ReportGroup.GroupsChanged, AddressOf UpdateCols
        AddHandler _ReportGroup.Grid.AfterDataRefresh, AddressOf ReportGridLoaded
        AddHandler _ReportGroup.Grid.MouseDown, AddressOf ShowGridContextMenu
        AddHandler _ReportGroup.GridSorted, AddressOf Aftersort
        ' The wizard follows the tabs once the report's steps are in place (LoadSteps runs before Show).
        AddHandler C1TabControl.SelectedIndexChanged, AddressOf OnTabSelectionChanged
        AddHandlerForCustomisation()
        LoadCustomReportInfo()
        ' Loading is cleared only after the custom report info is loaded, so LoadContextMenu
        ' builds the menus from that state.
        Loading = False
        LoadContextMenu()
        IsBusy = True
        ResizeCollectors()
        IsBusy = False
        UpdateNavigationButtons()
        CustomisationButton.Enabled = Not _comodFiles.Access.IsSystemEngineer
        ' Sets the size to 80% of the working area. For example, a 1920×1040 work area gives
        ' 1536×832.
        Me.Size = New Drawing.Size(My.Computer.Screen.WorkingArea.Width * 0.8, My.Computer.Screen.WorkingArea.Height * 0.8)
        ' In design mode, the checkbox reset and the total-row colours below are skipped.
        If Me.DesignMode Then
            Return
        End If
        chkSaveRunTimeSettings.Checked = False
        _ReportGroup._styleGroup.BackColor = Color.FromArgb(_comodFiles.Colours.Standard.ReportGenViewTotalBackColor)
        _ReportGroup._styleGroup.ForeColor = Color.FromArgb(_comodFiles.Colours.Standard.ReportGenViewTotalTextColor)
    End Sub

    ''' <summary>
    ''' Capping the label at the panel's size keeps its text within the panel before the collectors
    ''' are resized.
    ''' </summary>
    Private Sub ResizeInstructionsLabel(sender As Object, e As EventArgs)
        lblInstructions.MaximumSize = pnlInstructions.Size
        ResizeCollectors()
    End Sub

End Class
End Namespace
