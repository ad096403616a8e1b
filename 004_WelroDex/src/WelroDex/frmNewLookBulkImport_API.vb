' Shows staff rows from a bulk import across four list views (create, update, delete and invalid)
' and turns the ticked rows into grouped text entries for the importer. AddToImportStaff refreshes
' the column indexes and then passes every ticked row from the three importable lists to
' AddImportedItem. AddImportedItem files each row under its Tag. AtLeastOneItemChecked uses the
' same three lists to decide whether anything is selected. UpdateTotals writes a labelled count
' for each list into the nssMain items, and RefreshControlStates shows the list whose label begins
' nssMain's text, so those labels link the two methods. The shared helpers at the end either pass
' a target and value on to other forms' setters or cast the target and set one property.
Namespace WelroDex
Partial Public Class frmNewLookBulkImport_API
    Inherits frmBulkImport_API

#Region "Vars"

#End Region

#Region "Functions"

    ''' <summary>
    ''' Only ticked rows from the create, update and delete lists are collected, and invalid rows
    ''' never are. Entries are added to outImportedStaff without clearing what it already holds.
    ''' </summary>
    Public Overrides Sub AddToImportStaff(ByRef outImportedStaff As SortedList(Of String, List(Of String)))

        ' This refreshes ColumnHeadingIndexes before AddImportedItem looks up the Surname, First
        ' name and Code columns.
        GetColumnIndexes()

        ' The lists are read in the order create, update, delete. Where a Tag appears in more than
        ' one list, its create entries come first in that Tag's list, then update, then delete.
        Dim createList As List(Of ListViewItem) = nlvCreate.CheckedItems()

        For i As Integer = 0 To createList.Count - 1

            AddImportedItem(createList(i), outImportedStaff)

        Next

        Dim updateList As List(Of ListViewItem) = nlvUpdate.CheckedItems()

        For i As Integer = 0 To updateList.Count - 1

            AddImportedItem(updateList(i), outImportedStaff)

        Next

        Dim deleteList As List(Of ListViewItem) = nlvDelete.CheckedItems()

        For i As Integer = 0 To deleteList.Count - 1

            AddImportedItem(deleteList(i), outImportedStaff)

        Next

    End Sub

    ''' <summary>
    ''' The Surname, First name and Code cells are found through ColumnHeadingIndexes, so
    ''' GetColumnIndexes must run first. AddToImportStaff does this before its loops.
    ''' </summary>
    Private Sub AddImportedItem(ByVal [item] As System.Windows.Forms.ListViewItem, ByRef outImportedStaff As SortedList(Of String, List(Of String)))

        ' Rows with no Tag are skipped, since the Tag is the grouping key.
        If [item].Tag <> "" AndAlso [item].Tag IsNot Nothing Then

            ' The list for a Tag is created only once, so a repeated Tag never makes Add throw on
            ' a duplicate key.
            If Not outImportedStaff.ContainsKey([item].Tag.ToString()) Then

                ' For a String Tag, CType and ToString give the same text. The key added here
                ' therefore matches the one checked above and the one indexed below.
                outImportedStaff.Add(CType([item].Tag, String), New List(Of String))

            End If

            ' Each index starts at -1 and takes the heading's position only when
            ' ColumnHeadingIndexes holds that exact heading name.
            Dim iSurname As Integer = -1
            If ColumnHeadingIndexes.ContainsKey("Surname") Then
                iSurname = ColumnHeadingIndexes("Surname")
            End If

            Dim iFirstName As Integer = -1
            If ColumnHeadingIndexes.ContainsKey("First name") Then
                iFirstName = ColumnHeadingIndexes("First name")
            End If

            Dim iCode As Integer = -1
            If ColumnHeadingIndexes.ContainsKey("Code") Then
                iCode = ColumnHeadingIndexes("Code")
            End If

            ' Each entry is stored as "Surname, First name, Code", for example "Smith, Jo, S01".
            ' Rows that share a Tag are appended to one list under that key.
            outImportedStaff([item].Tag.ToString()).Add([item].SubItems(iSurname).Text & ", " & [item].SubItems(iFirstName).Text & ", " & [item].SubItems(iCode).Text)

        End If

    End Sub

    Public Overrides Sub ResizeColumns()

        ' Each list is sized to its content first and to its headings second.
        nlvCreate.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
        nlvCreate.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)

        nlvUpdate.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
        nlvUpdate.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)

        nlvDelete.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
        nlvDelete.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)

        ' The invalid list is resized along with the other three, although its rows are never
        ' imported.
        nlvInvalid.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
        nlvInvalid.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)

    End Sub

    ''' <summary>
    ''' Items 0 to 3 of nssMain stand for the create, update, delete and invalid lists, in that
    ''' order.
    ''' </summary>
    Public Overrides Sub UpdateTotals()

        ' Each count covers all rows in its list, ticked or not, so the totals do not change when
        ' rows are ticked.
        Dim editCount As Integer = nlvCreate.Items.Count

        Dim updateCount As Integer = nlvUpdate.Items.Count

        Dim deleteCount As Integer = nlvDelete.Items.Count

        Dim invalidCount As Integer = nlvInvalid.Items.Count

        ' A count is appended only when it is nonzero, so 3 items give "Create (3)" and none gives
        ' "Create". RefreshControlStates matches on the leading word, so it must stay first.
        nssMain.Items(0) = "Create" & If(editCount = 0, "", " (" & CType(editCount, String) & ")")
        nssMain.Items(1) = "Update" & If(updateCount = 0, "", " (" & CType(updateCount, String) & ")")
        ' The delete count is labelled "Total" and the invalid count "Total staff on file".
        ' Because both labels begin with "Total", RefreshControlStates needs a second test to tell
        ' them apart.
        nssMain.Items(2) = "Total" & If(deleteCount = 0, "", " (" & CType(deleteCount, String) & ")")

        nssMain.Items(3) = "Total staff on file" & If(invalidCount = 0, "", " (" & CType(invalidCount, String) & ")")

        nssMain.Refresh()

    End Sub

    ''' <summary>
    ''' At most one list is visible, because the four prefix tests exclude each other. If nssMain's
    ''' text matches none of them, all four lists are hidden.
    ''' </summary>
    Private Sub RefreshControlStates()

        nlvCreate.Visible = nssMain(False).StartsWith("Create")

        nlvUpdate.Visible = nssMain(False).StartsWith("Update")

        ' "Total staff on file" also starts with "Total". Without the second test, the delete list
        ' would show together with the invalid list.
        nlvDelete.Visible = nssMain(False).StartsWith("Total") AndAlso Not nssMain(False).StartsWith("Total staff on file")

        nlvInvalid.Visible = nssMain(False).StartsWith("Total staff on file")

    End Sub

    ''' <summary>
    ''' The invalid list is left out, matching AddToImportStaff, so invalid rows alone never count
    ''' as a selection.
    ''' </summary>
    Public Overrides Function AtLeastOneItemChecked() As Boolean

        ' The checks stop at the first list that has a ticked row, so later lists are not queried.
        If nlvCreate.CheckedItems().Count > 0 Then

            Return True

        ElseIf nlvUpdate.CheckedItems().Count > 0 Then

            Return True

        ElseIf nlvDelete.CheckedItems().Count > 0 Then

            Return True

        End If

        Return False

    End Function

#End Region

#Region "Subs"


    ''' <summary>
    ''' The master tick sets every row in the three importable lists and leaves the invalid list
    ''' unchanged.
    ''' </summary>
    Private Sub SelectDeselectAllChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        For CreateItemIndex As Integer = 0 To nlvCreate.Items.Count - 1

            ' Every row takes the master box's state, so unticking the box clears rows that were
            ' ticked one by one.
            nlvCreate.Items(CreateItemIndex).Checked = nckSelectDeselectAll.Checked

        Next

        For UpdateItemIndex As Integer = 0 To nlvUpdate.Items.Count - 1

            nlvUpdate.Items(UpdateItemIndex).Checked = nckSelectDeselectAll.Checked

        Next

        For DeleteItemIndex As Integer = 0 To nlvDelete.Items.Count - 1

            nlvDelete.Items(DeleteItemIndex).Checked = nckSelectDeselectAll.Checked

        Next

    End Sub

    ''' <summary>
    ''' The Handles clause ties this to the create tick box, so each change to that box sets every
    ''' create row to the box's new state.
    ''' </summary>
    Private Sub ApplyCheckStateToItems(ByVal sender As Object, ByVal e As System.EventArgs) Handles nckSelectDeselectCreate.CheckedChanged

        For i As Integer = 0 To nlvCreate.Items.Count - 1

            nlvCreate.Items(i).Checked = nckSelectDeselectCreate.Checked

        Next

    End Sub

    ''' <summary>
    ''' Every row in the update list takes the state of the update tick box.
    ''' </summary>
    Private Sub ApplyCheckStateToUpdateItems(ByVal sender As Object, ByVal e As System.EventArgs)

        For i As Integer = 0 To nlvUpdate.Items.Count - 1
            nlvUpdate.Items(i).Checked = nckSelectDeselectUpdate.Checked
        Next


    End Sub

    Private Sub ApplyCheckStateToDeleteItems(ByVal sender As Object, ByVal e As System.EventArgs) Handles nckSelectDeselectDelete.CheckedChanged

        For i As Integer = 0 To nlvDelete.Items.Count - 1

            nlvDelete.Items(i).Checked = nckSelectDeselectDelete.Checked

        Next

    End Sub

#End Region

    ''' <summary>
    ''' Returns the message text that StringTable holds for id, typed as Object.
    ''' </summary>
    Friend Shared Function GetIndexedValue(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    ''' <summary>
    ''' The target and colour are passed unchanged to the shared method of the same name on
    ''' frmNewLookSettingsLeave.
    ''' </summary>
    Friend Shared Sub SetButtonInactiveTextColour(ByVal a As Object, ByVal value As Color)
        Global.WelroDex.frmNewLookSettingsLeave.SetButtonInactiveTextColour(a, value)
    End Sub

    Friend Shared Sub SetButtonStyle(ByVal target As Object, ByVal value As NewButton.NewButtonStyle)
        Global.WelroDex.frmNewLookImportDepartmentsAndRoles.SetButtonStyle(target, value)
    End Sub

    ''' <summary>
    ''' This setter and the three after it pass target and value straight on to DayGroupForm's
    ''' shared methods of the same names.
    ''' </summary>
    Friend Shared Sub SetTitleBarControlBoxImageColor(ByVal target As Object, ByVal value As Color)
        Global.App.RosterSelection.DayGroupForm.SetTitleBarControlBoxImageColor(target, value)
    End Sub

    Friend Shared Sub SetTitleBarHighlightColor(ByVal target As Object, ByVal value As Color)
        Global.App.RosterSelection.DayGroupForm.SetTitleBarHighlightColor(target, value)
    End Sub

    Friend Shared Sub SetTitleBarIcon(ByVal target As Object, ByVal value As Object)
        Global.App.RosterSelection.DayGroupForm.SetTitleBarIcon(target, value)
    End Sub

    Friend Shared Sub SetTitleBarIconStyle(ByVal target As Object, ByVal value As NewTitleBar.ICON_STYLE)
        Global.App.RosterSelection.DayGroupForm.SetTitleBarIconStyle(target, value)
    End Sub

    Friend Shared Sub SetTitleBarIconVisible(ByVal target As Object, ByVal value As NewTitleBar.ICON_VISIBLE)
        Global.App.RosterSelection.DayGroupForm.SetTitleBarIconVisible(target, value)
    End Sub

    ''' <summary>
    ''' From here on, the setters cast target with DirectCast. A target of any other type throws
    ''' InvalidCastException instead of being ignored.
    ''' </summary>
    Friend Shared Sub SetHighlight(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, NewCheckBox).Highlight = value
    End Sub

    Friend Shared Sub SetListViewFontPaddingPoints(ByVal target As Object, ByVal value As Single)
        DirectCast(target, NewListView).FontPaddingPoints = value
    End Sub

    Friend Shared Sub SetListViewHideHeaders(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, NewListView).HideHeaders = value
    End Sub

    Friend Shared Sub SetListViewRoundedBase(ByVal target As Object, ByVal value As NewListView.RoundedBaseOptions)
        DirectCast(target, NewListView).RoundedBase = value
    End Sub

    Friend Shared Sub SetTitleBarButtonHoverBackground(ByVal target As Object, ByVal value As Color)
        DirectCast(target, NewTitleBar).ButtonHoverBackground = value
    End Sub

    Friend Shared Sub SetTitleBarHighlightOnClick(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, NewTitleBar).HighlightOnClick = value
    End Sub

    Friend Shared Sub SetTitleBarTextStyle(ByVal target As Object, ByVal value As NewTitleBar.TEXT_STYLE)
        DirectCast(target, NewTitleBar).TextStyle = value
    End Sub

    Friend Shared Sub SetTitleBarTitleVisible(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, NewTitleBar).TitleVisible = value
    End Sub

    ''' <summary>
    ''' Each roster view setter calls a ButtonListPanel method with a different name: Enabled calls
    ''' SetAllowWrap, Index calls SetGapSize, Count calls SetButtonWidthValue, Title calls
    ''' SetSearchText, Scale calls SetFontSize and Offset calls SetButtonWidth.
    ''' </summary>
    Friend Shared Sub SetRosterViewEnabled(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, ClientControls.ButtonListPanel).SetAllowWrap(value)
    End Sub

    Friend Shared Sub SetRosterViewIndex(ByVal target As Object, ByVal value As Integer)
        DirectCast(target, ClientControls.ButtonListPanel).SetGapSize(value)
    End Sub

    Friend Shared Sub SetRosterViewCount(ByVal target As Object, ByVal value As Integer)
        DirectCast(target, ClientControls.ButtonListPanel).SetButtonWidthValue(value)
    End Sub

    Friend Shared Sub SetRosterViewTitle(ByVal target As Object, ByVal value As String)
        DirectCast(target, ClientControls.ButtonListPanel).SetSearchText(value)
    End Sub

    Friend Shared Sub SetRosterViewScale(ByVal target As Object, ByVal value As Single)
        DirectCast(target, ClientControls.ButtonListPanel).SetFontSize(value)
    End Sub

    Friend Shared Sub SetRosterViewOffset(ByVal target As Object, ByVal value As Integer)
        DirectCast(target, ClientControls.ButtonListPanel).SetButtonWidth(value)
    End Sub
End Class
End Namespace
