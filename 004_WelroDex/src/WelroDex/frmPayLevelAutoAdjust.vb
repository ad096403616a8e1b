' Edits the qualification-based pay-level rules: each qualification has a name, a pay level and an
' internal code, plus entries that pair a SetTo value with a month count. The form loads pay
' details through ReadPayDetailsAPI2_0 and keeps a working set in payLevel, taken from
' PayLevelAutoAdjust through Clone. Two list views mirror that set: the upper one lists
' qualifications tagged with their internal code, and the lower one lists the selected
' qualification's entries tagged with their position. Closing, deleting an entry and deleting a
' qualification each copy payLevel back to PayLevelAutoAdjust, convert it into pdOriginal and
' write the pay details.
Imports ObsaTo.Core
Imports WelroDex.Cloud.Session
Imports WelroDex.MessageBox
Imports WelroDex.PayDetailsUtilsv2_0

Namespace WelroDex
''' <summary>
''' Add, edit and create open child dialogs that take payLevel itself, so they act on the working
''' set while this form only refreshes its lists afterwards.
''' </summary>
Public Class frmPayLevelAutoAdjust
    ''' <summary>
    ''' Filled by ReadPayDetailsAPI2_0 together with pdOriginal and passed back unchanged to each
    ''' WritePayDetailsAPI2_0 call.
    ''' </summary>
    Dim pdCheck As PayDetails
    ''' <summary>
    ''' Receives the converted qualifications before each write, so it is the record that actually
    ''' gets saved.
    ''' </summary>
    Dim pdOriginal As PayDetails

    ''' <summary>
    ''' Working set of qualifications. The position of each qualification in it matches the row
    ''' order that loadQualifications builds in lvwQualificationNames, and the add and edit handlers
    ''' depend on that match.
    ''' </summary>
    Dim payLevel As clQualifications
    ' Load in the current qualifications.
    Private Sub frmPayLevelAutoAdjust_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Stops here in the designer so that no pay details are read at design time.
        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then Exit Sub

        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)

        ' Load up the Pay Details information.
        If Not ReadPayDetailsAPI2_0(Me, Username, pdCheck, pdOriginal, True) Then
            ' Exit Sub is still needed after Close, because Close does not end this handler and
            ' the clone and load below would otherwise run without pay details.
            Me.Close()
            Exit Sub
        End If

        ' All edits go to this working set until one of the save paths copies it back.
        payLevel = Clone(PayLevelAutoAdjust)

        ' Load in the qualifications and qualification names
        loadQualifications()
    End Sub
    ' Add a new entry to the selected qualification.
    Private Sub btnAddEntry_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _
        btnAddEntry.Click
        Dim frmPayLevel As frmPayLevelAutoAdjustCreate

        ' Without a selected qualification, SelectedItems(0) below would fail, so the user is told
        ' to pick one first.
        If lvwQualificationNames.SelectedItems.Count = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Please select a qualification first.", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        ' Both branches open the same kind of dialog for the selected qualification's position,
        ' and the CaptureInProgress flag chooses which variant.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            frmPayLevel = New frmNewLookPayLevelAutoAdjustCreate(lvwQualificationNames.SelectedItems(0).Index, payLevel)
        Else
            frmPayLevel = New frmPayLevelAutoAdjustCreate(lvwQualificationNames.SelectedItems(0).Index, payLevel)
        End If

        ' Show the frmPayLevel form
        frmPayLevel.ShowDialog(Me)

        ' If the user clicked OK then add the new entry to the list.
        If frmPayLevel.DialogResult = System.Windows.Forms.DialogResult.OK Then
            Dim lvItem As ListViewItem

            ' The new row is built from the dialog's returned values rather than by reloading the
            ' whole list.
            lvItem = lvwQualifications.Items.Add(frmPayLevel.retSetTo)
            lvItem.SubItems.Add(frmPayLevel.retMonthToChange)
            ' The tag is the last index in the qualification's Entries, on the basis that the
            ' dialog appended the new entry to payLevel. Edit later passes this tag back as the
            ' entry's position.
            lvItem.Tag = payLevel(lvwQualificationNames.SelectedItems(0).Index).Entries.Count - 1

            ' Refreshes the row's code from payLevel, because loadQualificationNameEntries finds
            ' the qualification by this tag.
            lvwQualificationNames.SelectedItems(0).Tag = payLevel(lvwQualificationNames.SelectedItems(0).Index).InternalCode
        End If

        ' Sort the entries by the months worked.
        lvwQualifications.ListViewItemSorter = New ListViewItemComparer()
        ' The comparer sorts by month number, so entries with months 12, 3 and 24 end up as 3, 12,
        ' 24 and not in text order 12, 24, 3.
        lvwQualifications.Sort()
        ' Clearing the sorter keeps later Add calls in plain insertion order.
        lvwQualifications.ListViewItemSorter = Nothing

    End Sub
    ' Save the qualifications and close the form.
    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _
        btnClose.Click

        ' The same three-step save appears in both delete handlers: clone back to the shared set,
        ' convert into pdOriginal, then write with pdCheck.
        PayLevelAutoAdjust = Clone(payLevel)
        ConvertFromclQualifications(pdOriginal, PayLevelAutoAdjust)

        ' Write pay details for the file
        WritePayDetailsAPI2_0(Me, Username, pdCheck, pdOriginal, True, False)

        ' The dialog reports Cancel even after the write above, so a caller cannot use OK to tell
        ' whether anything was saved.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ' go through all qualifications collection
    Public Sub loadQualifications()
        ' Both lists are rebuilt from payLevel, so any rows added by hand since the last load are
        ' dropped.
        lvwQualificationNames.Items.Clear()
        lvwQualifications.Items.Clear()

        ' Load all the qualifications and their entries
        For k As Integer = 0 To payLevel.Count - 1
            Dim pdItem As ListViewItem

            ' Rows are added in payLevel order, so a row's Index equals the qualification's
            ' position in payLevel.
            pdItem = lvwQualificationNames.Items.Add(payLevel(k).Name)
            pdItem.SubItems.Add(payLevel(k).PayLevel)
            ' The internal code, not the row text, is the key that the entry reload and the delete
            ' handlers pass to payLevel.IndexOf.
            pdItem.Tag = payLevel(k).InternalCode

            For j As Integer = 0 To payLevel(k).Entries.Count - 1
                Dim caItem As ListViewItem

                ' Entries of every qualification go into one list here, and each tag is the
                ' entry's index within its own qualification.
                caItem = lvwQualifications.Items.Add(payLevel(k).Entries(j).SetTo)
                caItem.SubItems.Add(payLevel(k).Entries(j).MonthToChange)
                caItem.Tag = j
            Next
        Next

        If lvwQualificationNames.Items.Count > 0 Then
            ' Selecting the first qualification raises lvwQualificationNames_SelectedIndexChanged,
            ' which replaces the entry list with that qualification's entries only.
            lvwQualificationNames.Items(0).Selected = True

            btnEditQualification.Enabled = True
            btnDeleteQualification.Enabled = True
            btnAddEntry.Enabled = True

            ' The entry buttons are enabled only when at least one entry row exists, since with no
            ' rows there is nothing to edit or delete.
            If lvwQualifications.Items.Count > 0 Then
                lvwQualifications.Items(0).Selected = True

                btnEdit.Enabled = True
                btnDelete.Enabled = True
            End If
        End If

    End Sub
    ' Load the entries of the selected qualification.
    Private Sub loadQualificationNameEntries()

        Dim k As Integer

        If lvwQualificationNames.SelectedItems.Count > 0 Then
            ' Only the entry list is cleared, and only when a qualification is selected; with no
            ' selection the current rows stay in place.
            lvwQualifications.Items.Clear()

            Dim NameOfTarQualification As String = ""
            ' The Tag holds the qualification's internal code, which was set by
            ' loadQualifications, by create or by add entry.
            NameOfTarQualification = lvwQualificationNames.SelectedItems(0).Tag

            ' IndexOf gives -1 for an unknown code, and the list is then left empty.
            k = payLevel.IndexOf(NameOfTarQualification)

            If k <> -1 Then
                For i As Integer = 0 To payLevel(k).Entries.Count - 1
                    Dim lvi As ListViewItem
                    lvi = lvwQualifications.Items.Add(payLevel(k).Entries(i).SetTo)
                    lvi.SubItems.Add(payLevel(k).Entries(i).MonthToChange)
                    ' The tag is the entry's position in Entries, which the edit dialog uses to
                    ' find the entry again.
                    lvi.Tag = i
                Next
            End If
        End If

    End Sub
    ' Call the main edit routine.
    Private Sub btnEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        btnEdit.Click

        ItemClickEditHandler()

    End Sub
    ' Enable the buttons that depend on the selected entry.
    Private Sub lvwQualifications_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _
        lvwQualifications.SelectedIndexChanged

        ' Add entry depends on the qualification selection, while edit and delete depend on the
        ' entry selection.
        btnAddEntry.Enabled = lvwQualificationNames.SelectedItems.Count > 0
        btnEdit.Enabled = lvwQualifications.SelectedItems.Count > 0
        btnDelete.Enabled = lvwQualifications.SelectedItems.Count > 0
    End Sub
    ' Edit the selected entry.
    Private Sub ItemClickEditHandler()
        Dim frmPayLevel As frmPayLevelAutoAdjustCreate

        ' Exits quietly with no entry selected, so the edit button and double-click do nothing.
        If lvwQualifications.SelectedItems.Count = 0 Then Exit Sub

        If Not AppSettings.ControlHelpers.CaptureInProgress Then
            ' The month column text goes through CInt, so it must hold a number; the row's tag
            ' gives the entry's position in the qualification.
            frmPayLevel = New frmPayLevelAutoAdjustCreate(lvwQualificationNames.SelectedItems(0).Index, _
                                                          payLevel, _
                                                          lvwQualifications.SelectedItems(0).Text, _
                                                          CInt(lvwQualifications.SelectedItems(0).SubItems(1).Text), _
                                                          CInt(lvwQualifications.SelectedItems(0).Tag))
        Else
            frmPayLevel = New frmNewLookPayLevelAutoAdjustCreate(lvwQualificationNames.SelectedItems(0).Index, _
                                                                 payLevel, _
                                                                 lvwQualifications.SelectedItems(0).Text, _
                                                                 CInt(lvwQualifications.SelectedItems(0).SubItems(1).Text), _
                                                                 CInt(lvwQualifications.SelectedItems(0).Tag))
        End If

        ' Show the form for user input.
        frmPayLevel.ShowDialog(Me)

        ' If the user clicked cancel then exit, otherwise reload the entries.
        If frmPayLevel.DialogResult = System.Windows.Forms.DialogResult.Cancel Then Exit Sub

        ' Reloads from payLevel so the row shows the values the dialog stored.
        loadQualificationNameEntries()

    End Sub


    ' Call the main edit routine.
    Private Sub lvwQualifications_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        lvwQualifications.DoubleClick

        ItemClickEditHandler()

    End Sub

    ' Create a new qualification.
    Private Sub btnCreate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _
        btnCreate.Click
        Dim frmPayLevel As frmPayLevelAutoAdjustName

        If AppSettings.ControlHelpers.CaptureInProgress Then
            ' The dialog gets payLevel, and its retName, retPayLevel and retCode values fill the
            ' new row.
            frmPayLevel = New frmNewLookPayLevelAutoAdjustName(payLevel)
        Else
            frmPayLevel = New frmPayLevelAutoAdjustName(payLevel)
        End If

        ' Load the form to create a new name.
        frmPayLevel.ShowDialog(Me)

        ' If the user clicked cancel then exit the event.
        If frmPayLevel.DialogResult = System.Windows.Forms.DialogResult.Cancel Then Exit Sub

        Dim lvItem As ListViewItem

        lvItem = lvwQualificationNames.Items.Add(frmPayLevel.retName)
        lvItem.SubItems.Add(frmPayLevel.retPayLevel)
        ' The returned code becomes the row's key for later IndexOf lookups.
        lvItem.Tag = frmPayLevel.retCode

        ' Selecting the new last row raises the selection handler, which loads that
        ' qualification's entries.
        lvwQualificationNames.Items(lvwQualificationNames.Items.Count - 1).Selected = True

    End Sub

    ' Edit the selected qualification.
    Private Sub lvwQualificationNames_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        lvwQualificationNames.DoubleClick, btnEditQualification.Click

        ' Double-click and the edit button share this handler; with no selection nothing opens.
        If lvwQualificationNames.SelectedItems.Count > 0 Then
            EditQualificationName()
        End If

    End Sub
    ' Display the pay level qualification name, to save it, and to edit it.
    Private Sub EditQualificationName()
        Dim frmPayLevel As frmPayLevelAutoAdjustName

        ' Repeats the selection check because EditQualificationName can be called on its own.
        If lvwQualificationNames.SelectedItems.Count = 0 Then Exit Sub

        If Not AppSettings.ControlHelpers.CaptureInProgress Then
            ' The dialog receives the current code, name and pay level from the selected row,
            ' along with payLevel.
            frmPayLevel = New frmPayLevelAutoAdjustName(CStr(lvwQualificationNames.SelectedItems(0).Tag), _
                                                        payLevel, _
                                                        lvwQualificationNames.SelectedItems(0).Text, _
                                                        lvwQualificationNames.SelectedItems(0).SubItems(1).Text)
        Else
            frmPayLevel = New frmNewLookPayLevelAutoAdjustName(CStr(lvwQualificationNames.SelectedItems(0).Tag), _
                                                               payLevel, _
                                                               lvwQualificationNames.SelectedItems(0).Text, _
                                                               lvwQualificationNames.SelectedItems(0).SubItems(1).Text)
        End If

        ' After any result other than Cancel, both lists are rebuilt, so the selection goes back
        ' to the first qualification.
        frmPayLevel.ShowDialog(Me)

        ' If the user did not cancel then reload the lists.
        If frmPayLevel.DialogResult <> System.Windows.Forms.DialogResult.Cancel Then loadQualifications()

    End Sub
    ' Enable the buttons and show the entries of the selected qualification.
    Private Sub lvwQualificationNames_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _
        lvwQualificationNames.SelectedIndexChanged

        ' The entry list is usable only while a qualification is selected.
        lvwQualifications.Enabled = lvwQualificationNames.SelectedItems.Count > 0
        btnAddEntry.Enabled = lvwQualificationNames.SelectedItems.Count > 0
        btnDeleteQualification.Enabled = lvwQualificationNames.SelectedItems.Count > 0
        btnEdit.Enabled = lvwQualifications.SelectedItems.Count > 0
        btnDelete.Enabled = lvwQualifications.SelectedItems.Count > 0
        btnEditQualification.Enabled = lvwQualificationNames.SelectedItems.Count > 0

        If lvwQualifications.SelectedItems.Count > 0 Then
            ' When no qualification is selected, this clears the selection of the highlighted
            ' entry; otherwise that entry stays selected.
            lvwQualifications.SelectedItems(0).Selected = lvwQualificationNames.SelectedItems.Count > 0
        End If

        If lvwQualificationNames.SelectedItems.Count > 0 Then
            ' The entry list is loaded only when a qualification is selected.
            loadQualificationNameEntries()
        End If

        ' After a reload the first entry is selected, so edit and delete have a target as soon as
        ' a qualification is picked.
        If lvwQualifications.SelectedItems.Count = 0 Then
            If lvwQualificationNames.SelectedItems.Count > 0 Then
                If lvwQualifications.Items.Count > 0 Then
                    lvwQualifications.Items(0).Selected = True
                End If
            End If
        End If

        ' When the selection is cleared, the entry list is emptied so it shows no stale rows.
        If lvwQualificationNames.SelectedItems.Count = 0 Then
            lvwQualifications.Items.Clear()
        End If

    End Sub
    ' Delete the selected entry of the selected qualification.
    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _
        btnDelete.Click
        Dim iPos As Integer

        ' If there is no selected qualification then just exit.
        If lvwQualificationNames.SelectedItems.Count = 0 Then
            ' The confirmation below reads lvwQualifications.SelectedItems(0), so an entry row is
            ' expected to be selected.
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Please select a qualification first.", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        ' Verify that this is what the user wants to do...
        If modMessageBox.Show(Me, _
                              "Are you sure you want to delete this entry: " & _
                                    lvwQualifications.SelectedItems(0).Text, _
                              "Delete Entry", _
                              MessageBoxButtons.YesNo) _
                                        = System.Windows.Forms.DialogResult.Yes Then

            ' The qualification is found by its code tag, not by row position.
            iPos = payLevel.IndexOf(lvwQualificationNames.SelectedItems(0).Tag)

            If iPos = -1 Then
                modMessageBox.Show(Me, _
                                   "The selected qualification could not be found.", _
                                   "Delete Entry", _
                                   MessageBoxButtons.OK, _
                                   MessageBoxIcon.Exclamation)
            Else
                ' The entry is removed at the row's Index in the list view, so the list's row
                ' order has to match the order of Entries.
                payLevel(iPos).Entries.RemoveAt(lvwQualifications.SelectedItems(0).Index)
            End If
        End If

        ' The result is saved to the pay details at once, and the entry list is then reloaded from
        ' payLevel.
        PayLevelAutoAdjust = Clone(payLevel)
        ConvertFromclQualifications(pdOriginal, PayLevelAutoAdjust)

        ' Write pay details for the file
        WritePayDetailsAPI2_0(Me, Username, pdCheck, pdOriginal, True, False)

        loadQualificationNameEntries()
    End Sub

    ' Delete the selected qualification.
    Private Sub btnDeleteQualification_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _
        btnDeleteQualification.Click
        Dim iPos As Integer

        ' If there is no selected item then just exit.
        If lvwQualificationNames.SelectedItems.Count = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Please select a qualification first.", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        ' Verify that this is what the user wants to do...
        If modMessageBox.Show(Me, _
                              "Are you sure you want to delete this entry: " & _
                                    lvwQualificationNames.SelectedItems(0).Text, _
                              "Delete Quallification", _
                              MessageBoxButtons.YesNo) _
                                        = System.Windows.Forms.DialogResult.Yes Then

            ' The qualification is found by its internal code, so a stale tag leads to the
            ' not-found message and not to a wrong removal.
            iPos = payLevel.IndexOf(lvwQualificationNames.SelectedItems(0).Tag)

            If iPos = -1 Then
                modMessageBox.Show(Me, _
                                   "The selected qualification could not be found.", _
                                   "Delete Quallification", _
                                   MessageBoxButtons.OK, _
                                   MessageBoxIcon.Exclamation)
            Else
                ' Removing the qualification shifts later qualifications down by one, which is why
                ' both lists are fully rebuilt below.
                payLevel.RemoveAt(iPos)
            End If
        End If

        PayLevelAutoAdjust = Clone(payLevel)
        ConvertFromclQualifications(pdOriginal, PayLevelAutoAdjust)

        ' Write pay details for the file
        WritePayDetailsAPI2_0(Me, Username, pdCheck, pdOriginal, True, False)

        ' A full reload re-aligns row indexes with payLevel positions after the removal.
        loadQualifications()
    End Sub

    ' Sorts the entries by the number of months worked.
    Public Class ListViewItemComparer
        Implements IComparer

        ''' <summary>
        ''' Compares the month column numerically; a negative result puts x first, so rows sort in
        ''' ascending month order.
        ''' </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim monthsX As Integer
            Dim monthsY As Integer

            ' Integer.Parse throws if a month cell is not a whole number, which stops the sort.
            monthsX = Integer.Parse(CType(x, ListViewItem).SubItems(1).Text)
            monthsY = Integer.Parse(CType(y, ListViewItem).SubItems(1).Text)

            Return monthsX.CompareTo(monthsY)
        End Function
    End Class

End Class
End Namespace
