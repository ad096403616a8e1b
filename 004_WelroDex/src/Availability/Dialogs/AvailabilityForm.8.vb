' Copies one day's availability to other days picked in a grid. A select-all checkbox fills the
' grid's two check columns, with the second column only used in fortnight mode. The copy routine
' clones the selected tab's day into each checked day, then refreshes colours and tabs and
' collapses the shared edit pane. Tab event wiring is switched by detaching handlers and then
' re-attaching them if needed.
Namespace Availability.Dialogs
Partial Friend Class AvailabilityForm
  Inherits System.Windows.Forms.Form

  Public WithEvents btnCopy As System.Windows.Forms.Button
  Public WithEvents grpDay As System.Windows.Forms.GroupBox
  Public WithEvents btnOK As System.Windows.Forms.Button
  Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox

  Private Sub CopyAvailabilityToDays(ByVal sender As System.Object, ByVal e As System.EventArgs)
    ' The source day comes from the selected tab's Tag, and rows whose stored day equals it are
    ' skipped so no day is copied onto itself.
    Dim iSourceDay As Object = _tbDays.SelectedTab.Tag
    SetEnabledState(False)
    Dim grid As C1.Win.C1FlexGrid.C1FlexGrid = grdCopyToDays

    If grid.Cols.IndexOf(StringTable.StringTable.GetMessageText(678488)) >= 0 Then
      ' Row 0 is the header row, so data rows start at 1.
      For iRow As Integer = 1 To grid.Rows.Count - 1
        If CBool(grid.Item(iRow, StringTable.StringTable.GetMessageText(678488))) Then
          Dim iDay As Integer = CInt(grid.GetUserData(iRow, StringTable.StringTable.GetMessageText(678488)))
          If iDay <> iSourceDay Then
            ' Each target day receives the result of Clone on the source entry rather than the
            ' source object itself.
            _currentEntry(iDay) = WelroDex._comodMain.Clone(Of WelroDex.clAvailability.clDay)(_currentEntry(CInt(iSourceDay)))
          End If
        End If
        ' A checked cell in the second column only counts when fortnight mode is on, so in weekly
        ' mode it is ignored.
        If CBool(grid.Item(iRow, StringTable.StringTable.GetMessageText(678508))) AndAlso rdFortnight.Checked Then
          Dim iDay2 As Integer = CInt(grid.GetUserData(iRow, StringTable.StringTable.GetMessageText(678508)))
          If iDay2 <> iSourceDay Then
            _currentEntry(iDay2) = WelroDex._comodMain.Clone(Of WelroDex.clAvailability.clDay)(_currentEntry(CInt(iSourceDay)))
          End If
        End If
      Next
      grid = Nothing
      ' Refreshing afterwards makes the copied days show up in the radio colours and day tabs.
      UpdateRadioColors()
      RefreshDayTabs()
      pnlSharedEditCtls.Panel2Collapsed = True
      SetEnabledState(False)
    End If
  End Sub

  Private Sub FillCopyGrid(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Dim grid As C1.Win.C1FlexGrid.C1FlexGrid = grdCopyToDays
    For iRow As Integer = 1 To grid.Rows.Count - 1
      ' Every data row's first column follows select-all, and the second column is set only if
      ' fortnight mode is also on, otherwise it is cleared.
      grid.Item(iRow, StringTable.StringTable.GetMessageText(678488)) = chkSelectAll.Checked
      grid.Item(iRow, StringTable.StringTable.GetMessageText(678508)) = chkSelectAll.Checked AndAlso rdFortnight.Checked
    Next
    grid = Nothing
  End Sub

  Public Sub SetTabEventsEnabled(ByVal enabled As Boolean)
    ' Removing both handlers first means repeated calls with True never attach them twice, and
    ' calling with False leaves them detached.
    RemoveHandler _tbDays.SelectedIndexChanged, AddressOf AttachEditorToSelectedTab
    RemoveHandler _tbDays.SelectedIndexChanging, AddressOf OnSelectedIndexChanging
    If enabled Then
      AddHandler _tbDays.SelectedIndexChanged, AddressOf AttachEditorToSelectedTab
      AddHandler _tbDays.SelectedIndexChanging, AddressOf OnSelectedIndexChanging
    End If
  End Sub

  Private Sub HandlePanelPaint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs)

  End Sub

  Private Sub HandleRefreshClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
    RefreshRosterTabs()
  End Sub

  Private Sub HandleNoOpEvent(ByVal sender As System.Object, ByVal e As System.EventArgs)

  End Sub

  Private Sub HandleSelectionChanged(ByVal sender As Object, ByVal e As C1.Win.C1Schedule.SelectionChangedEventArgs)
    ClearLayout()
  End Sub

  Private Sub HandleUnusedEvent(ByVal sender As System.Object, ByVal e As System.EventArgs)

  End Sub
End Class
End Namespace
