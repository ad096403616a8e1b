' Rebuilds the availability grid from the loaded staff availability list, keeping only selected
' staff when filters are present, then flags rows whose range lies within another row of the same
' group. Rows are added through AddAvailabilityRow, which fills _rowsByDate. Each group is then
' sorted and compared pairwise. Drawing is suspended for the whole rebuild, and the grid is
' finally resized and sorted on three columns.
Imports C1.C1Pdf
Imports C1.Win.C1FlexGrid
Imports ObsaTo.Core
Imports ObsaTo.Entities
Imports ObsaTo.ExceptionManagement
Imports WelroDex.AvailabilityUtilsv2_0

Namespace WelroDex
Partial Public Class frmCombinedLeaveUnavailability
  Inherits System.Windows.Forms.Form

  Implements Availability.Dialogs.AvailabilityForm.AvailabilityUpdater

  Private Sub ApplyAvailabilityStyles()
    Dim CompletelyRedraw As Boolean
    Dim StaffIndex As Integer
    Dim SubItem As Integer
    Dim SortValue As String
    Dim i As Integer, x As Integer
    Dim OuterRow As Row
    Dim InnerRow As Row
    Dim Line As String

    Dim Tag As clsTag

    InitAvailabilityGrid()
    _rowsByDate.Clear()
    ' Leaves only the first grid row, so rows from an earlier call do not remain.
    grdAvailability.Rows.Count = 1

    ' Keeps the caller's redraw setting, so drawing is switched back on only if it was on before.
    CompletelyRedraw = grdAvailability.Redraw
    grdAvailability.Redraw = False

    For StaffIndex = 0 To _availabilityList.Items.Count - 1
      If Not FiltersPresent() OrElse (FiltersPresent() AndAlso SelectedStaff.Contains(CStr(_availabilityList.Items(StaffIndex).StaffId))) Then
        For SubItem = 0 To _availabilityList.Items(StaffIndex).Items.Count - 1
          Tag = New clsTag(StaffIndex, SubItem)
          ' Removes the time of day from the stored list items themselves, not just from the grid
          ' copy.
          _availabilityList.Items(StaffIndex).Items(SubItem).StartDate = _availabilityList.Items(StaffIndex).Items(SubItem).StartDate.Date
          _availabilityList.Items(StaffIndex).Items(SubItem).EndDate = _availabilityList.Items(StaffIndex).Items(SubItem).EndDate.Date
          AddAvailabilityRow(ConvertEntry(_availabilityList.Items(StaffIndex).StaffId, _availabilityList.Items(StaffIndex).Items(SubItem)), Tag, _availabilityList.Items(StaffIndex).Items(SubItem).API_ID)
        Next
      End If
    Next

    For Each SortValue In _rowsByDate.Keys
      ' Sorts each group before the scan, because each row is compared only with rows that come
      ' before it in this order.
      _rowsByDate(SortValue).Sort(AddressOf CompareRowsByKey)
      For i = _rowsByDate(SortValue).Count - 1 To 0 Step -1
        OuterRow = _rowsByDate(SortValue)(i)
        ' Each pair is checked once, with x below i. For three rows the pairs are (2,1), (2,0) and
        ' (1,0).
        For x = i - 1 To 0 Step -1
          InnerRow = _rowsByDate(SortValue)(x)
          ' The earlier row is marked when its value in the first looked-up column is at least the
          ' outer row's and its value in the second is at most the outer row's.
          If InnerRow(StringResources2.StringTable.GetMessageText(67464)) >= OuterRow(StringResources2.StringTable.GetMessageText(67464)) AndAlso InnerRow(StringResources2.StringTable.GetMessageText(85926)) <= OuterRow(StringResources2.StringTable.GetMessageText(85926)) Then
            InnerRow.StyleNew.Font = CreateFontOrDefault(grdAvailability.Font, FontStyle.Strikeout)
            InnerRow.StyleNew.BackColor = GetHighlightColor()
            Line = ""
            Line = StringResources2.StringTable.GetMessageText(681878)
            Line &= StringResources2.StringTable.GetMessageText(681942)
            Line = Line & StringResources2.StringTable.GetMessageText(682038) & Format(OuterRow(StringResources2.StringTable.GetMessageText(67464)), StringResources2.StringTable.GetMessageText(217818))
            Line = Line & StringResources2.StringTable.GetMessageText(63582) & Format(OuterRow(StringResources2.StringTable.GetMessageText(85926)), StringResources2.StringTable.GetMessageText(217818))
            ' If several outer rows contain the same inner row, the note from the one checked
            ' last, the lowest index above it, remains.
            InnerRow(StringResources2.StringTable.GetMessageText(681664)) = Line
          End If
        Next
      Next
    Next

    grdAvailability.AutoSizeCols()
    grdAvailability.AutoSizeRows()

    grdAvailability.Cols(StringResources2.StringTable.GetMessageText(682068)).StyleNew.Font = CreateFontOrDefault(grdAvailability.Font, FontStyle.Regular)
    grdAvailability.Cols(StringResources2.StringTable.GetMessageText(682068)).Sort = SortFlags.Ascending
    grdAvailability.Cols(StringResources2.StringTable.GetMessageText(67464)).Sort = SortFlags.Ascending
    grdAvailability.Cols(StringResources2.StringTable.GetMessageText(43318)).Sort = SortFlags.Ascending
    ' Sorts across all columns, using the ascending flags set on the three columns above.
    grdAvailability.Sort(SortFlags.UseColSort, 0, grdAvailability.Cols.Count - 1)

    If CompletelyRedraw Then
      grdAvailability.Redraw = True
    End If
  End Sub

End Class
End Namespace
