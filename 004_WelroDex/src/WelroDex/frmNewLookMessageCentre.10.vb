' Handles the notes part of the message centre form. PopulateNoteList loads or reuses
' _currentNotes and fills lvwNotes, newest entry first, with each item's Tag holding its index in
' _currentNotes.Items. ShowSelectedNoteDetails reads that Tag to show one note, and
' ConfirmAndSaveNotes uses it to remove a note, write the list back and rebuild the view. On tabs
' 3 and 4 the handlers switch to Sportal data keyed on _attachmentFolder. ShowNotes and EditNotes
' flip between a read-only summary and an editable text box with enabled date pickers.
Namespace WelroDex
Partial Public Class frmNewLookMessageCentre
    Inherits System.Windows.Forms.Form

    '******************** NOTES**************************************
    Private comps As ObsaTo.Core.Notes

    Private Sub PopulateNoteList(ByVal reload As Boolean)
        Dim row As Integer
        Dim srow As Integer

        lvwNotes.Items.Clear()
        ' Passing False reuses the in-memory _currentNotes, as after a deletion, so unsaved
        ' removals are not overwritten by a fresh read.
        If reload = True Then
            ReadNotesAPI2_0(Me, comps, _currentNotes, True, False)
        End If

        With _currentNotes
            ' Notes with neither a from nor a to date are dropped only when more than one note
            ' exists, so a lone undated note still shows. The loop runs backwards so RemoveAt does
            ' not shift indices still to be checked.
            If .Items.Count > 1 Then
                For srow = .Items.Count - 1 To 0 Step -1
                    If .Items(srow).FromDate = Nothing AndAlso .Items(srow).ToDate = Nothing Then
                        .Items.RemoveAt(srow)
                    End If
                Next
            End If

            ' Adding from the last index down shows the newest entry at the top. With three notes,
            ' the rows carry tags 2, 1, 0, so Tag, not the row position, maps back to the
            ' collection.
            For row = .Items.Count - 1 To 0 Step -1
                lvwNotes.Items.Add(.Items(row).FromDate & " - " & .Items(row).Text).Tag = row
            Next
        End With

        ' Selecting the first row (the last note) raises the selection handler, which fills the
        ' detail view.
        If lvwNotes.Items.Count > 0 Then
            lvwNotes.Items(0).Selected = True
            lvwNotes.Select()
        End If
    End Sub

    Private Sub ConfirmAndSaveNotes(sender As Object, e As EventArgs)
        Dim response As DialogResult
        Dim sitem As Integer
        If lvwNotes.SelectedIndices.Count <> 0 Then
            Select Case nssMain.SelectedIndex
                ' For the Sportal tabs, nothing happens until ShowSelectedNoteDetails has set
                ' _attachmentFolder from a selected message.
                Case 4, 3
                    If _attachmentFolder = "" Then
                        Exit Sub
                    End If
                    If _attachmentFolder <> "" Then
                        response = MessageBox.Show(Me, "Do You Want to Overwrite this Message?", "Overwrite Message", MessageBoxButtons.YesNo)
                        If response = DialogResult.Yes Then
                            RunSportalSql(StringTable.StringTable.GetMessageText(888704) & _sqlUtils.Squote(_attachmentFolder) & StringTable.StringTable.GetMessageText(888806) & _sqlUtils.Squote(_attachmentFolder) & StringTable.StringTable.GetMessageText(888894) & _sqlUtils.Squote(_attachmentFolder))
                        End If
                    End If
                    InitialiseMessageCentre()
                Case Else
                    sitem = lvwNotes.SelectedIndices(0)
                    response = MessageBox.Show(Me, "Do You Want to Overwrite this Message?", "Overwrite Message", MessageBoxButtons.YesNo)
                    If response = DialogResult.Yes Then
                        ' The Tag gives the collection index, which differs from the list row
                        ' because the list is reversed.
                        _currentNotes.Items.RemoveAt(CInt(lvwNotes.Items(sitem).Tag))
                        WriteNotesAPI2_0(Me, True, comps, _currentNotes, True, False)
                        ' The list is rebuilt so every Tag matches the shifted indices. Removing
                        ' tag 1 from three notes leaves two, retagged 1 and 0.
                        PopulateNoteList(False)
                        ' With no notes left, both text boxes are cleared so the removed note's
                        ' text is not left on screen.
                        If lvwNotes.Items.Count = 0 Then
                            txtNotes.Text = ""
                            txtclocknote.Text = ""
                        End If
                        InitialiseMessageCentre()
                    End If
            End Select
        End If
    End Sub

    Private Sub ShowSelectedNoteDetails(sender As Object, e As EventArgs)
        Dim sitem As Integer
        Dim mitem As Integer
        Dim d As Integer
        Dim i As Integer
        Dim y As Integer
        Dim str As String
        Dim staff As String
        Dim stext As String
        Dim lstext As String

        Dim seenrow As Integer
        Dim seenkey As Long
        Dim seenidx As Integer

        ' Selection state is reset first, so a failed or empty selection leaves no stale note
        ' index, recipients or folder for the save handler.
        _excludedNoteTypes.Clear()
        _emailAddresses.Clear()
        _selectedNoteIndex = -1
        _attachmentFolder = ""

        Select Case nssMain.SelectedIndex
            Case 3, 4
                ShowSportalNote()
                Exit Sub
        End Select

        If lvwNotes.SelectedItems.Count > 0 Then
            sitem = lvwNotes.SelectedIndices(0)
            mitem = CInt(lvwNotes.Items(sitem).Tag)
            _selectedNoteIndex = CInt(lvwNotes.Items(sitem).Tag)

            stext = ""
            With _currentNotes
                ' A note with any departments is treated as department-addressed and its staff ids
                ' are ignored. Otherwise it is staff-addressed.
                If .Items(mitem).Departments.Count > 0 Then
                    rdNoteToDepartment.Checked = True
                    For d = 0 To .Items(mitem).Departments.Count - 1
                        If stext <> "" Then
                            stext = stext & StringTable.StringTable.GetMessageText(4824)
                        End If
                        stext = stext & .Items(mitem).Departments(d)
                        str = CStr(.Items(mitem).Departments(d))
                        If Not _emailAddresses.Contains(str) Then
                            _emailAddresses.Add(str)
                        End If
                    Next
                Else
                    rdNoteToStaff.Checked = True
                    For i = 0 To .Items(mitem).StaffIds.Count - 1
                        ' The separator is added before the name lookup, so an id missing from
                        ' CurrentStaff still adds a separator but no name.
                        If stext <> "" Then
                            stext = stext & StringTable.StringTable.GetMessageText(4824)
                        End If
                        y = App.RosterHelpers.CurrentStaff.IndexOf(CStr(.Items(mitem).StaffIds(i)), False)
                        If y <> -1 Then
                            stext = stext & App.RosterHelpers.CurrentStaff(y).FullName(False, False, False, False)
                        End If
                        staff = CStr(.Items(mitem).StaffIds(i))
                        If Not _excludedNoteTypes.Contains(staff) Then
                            _excludedNoteTypes.Add(staff)
                        End If
                    Next
                End If

                ' Names of Confirmed
                lstext = ""
                For seenrow = 0 To .Items(mitem).SeenBy.Count - 1
                    If lstext <> "" Then
                        lstext = lstext & StringTable.StringTable.GetMessageText(4824)
                    End If
                    ' SeenBy keys are staff ids. Each one found in CurrentStaff adds a name plus
                    ' the time it was seen, formatted as day/month/year with the hour.
                    seenkey = .Items(mitem).SeenBy.Keys(seenrow)
                    seenidx = App.RosterHelpers.CurrentStaff.IndexOf(CStr(seenkey), True)
                    If seenidx <> -1 Then
                        lstext = lstext & App.RosterHelpers.CurrentStaff(seenidx).FullName(False, True, False, False) & " - " & .Items(mitem).SeenBy(seenkey).ToString("dd/MM/yyyy HH:mm tt")
                    End If
                Next

                Me.txtNotes.Text = "From: " & .Items(mitem).FromDate & " To: " & .Items(mitem).ToDate & vbNewLine & stext & vbNewLine & .Items(mitem).Text & vbNewLine & lstext
                txtclocknote.Text = .Items(mitem).Text

                ' The date pickers are only set for dates that are not Nothing. Otherwise they
                ' keep whatever value they showed before.
                If .Items(mitem).ToDate <> Nothing Then
                    Me.dtClockNoteEnd.Value = .Items(mitem).ToDate
                End If
                If .Items(mitem).FromDate <> Nothing Then
                    Me.dtClockNoteStart.Value = .Items(mitem).FromDate
                End If

                Me.chkReqEmpConfirm.Checked = .Items(mitem).RequireConfirm
            End With

            ShowNotes()
        End If
    End Sub

    ''' <summary>
    ''' Read-only view: the combined summary box is shown and the dates are locked.
    ''' </summary>
    Public Sub ShowNotes()
        txtclocknote.Visible = False
        Me.txtNotes.Visible = True
        txtNotes.ReadOnly = True
        Me.dtClockNoteEnd.Enabled = False
        Me.dtClockNoteStart.Enabled = False
        Me.LoadNotesDeptOrStaff()
    End Sub

    ''' <summary>
    ''' Editing view: only the note text box is shown, with both date pickers enabled for changes.
    ''' </summary>
    Public Sub EditNotes()
        txtclocknote.Visible = True
        txtNotes.Visible = False
        Me.dtClockNoteEnd.Enabled = True
        Me.dtClockNoteStart.Enabled = True
    End Sub

    ''' <summary>
    ''' Event handler that refreshes the department or staff selection when its source control
    ''' changes.
    ''' </summary>
    Private Sub ReloadNotesOnChange(sender As Object, e As EventArgs)
        LoadNotesDeptOrStaff()
    End Sub
End Class
End Namespace
