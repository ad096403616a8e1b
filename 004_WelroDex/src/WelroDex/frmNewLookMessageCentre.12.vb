' Loads Sportal notes and mobile app users for the message centre form. ShowSportalNote reads the
' note DataRow kept in the selected list view item's Tag and copies its title, body and dates into
' the edit controls. The note's type decides whether department codes (SportalNoteDeptList) or
' staff codes (SportalStaffCodeList) are loaded into a shared list. LoadNotesDeptOrStaff and
' EditNotes then run. Both shared lists are cleared first, so codes from a previously shown note
' do not carry over.
Imports WelroDex.CommonProcedures

Imports System.Security.Cryptography

Imports System.Data.OleDb
Imports System.ServiceModel
Imports System.ServiceModel.Description
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Input
Imports C1.Win.C1Schedule
Imports C1.Win.C1Command

Imports System.Net.Mail
Imports System.Web

Imports WelroDex.Cloud.Session
Imports WelroDex.SportalRestAPI
Imports C1.Win.C1SuperTooltip
Namespace WelroDex
Partial Public Class frmNewLookMessageCentre
    Inherits System.Windows.Forms.Form

    Public Function GetMobileAppUsers(ByVal SiteCode As String) As List(Of String)

        Dim objutils As New Utils

        Dim Appuserlist As New List(Of String)

        Dim Appuser As DataTable = SportalRestAPI.restModSportal.Get_SportalTable("SELECT *FROM Sportal_MDev_Users WHERE site_code = " &
                                                      objutils.Squote(SiteCode) & " ORDER BY Firstname,Surname")

        ' A missing table or zero rows gives an empty list rather than Nothing.
        If Not Appuser Is Nothing Then
            If Appuser.Rows.Count > 0 Then
                For Each row In Appuser.Rows
                    ' Each staff code is kept once, at its first position in the first-name,
                    ' surname order. For example, rows A, B, A give the list A, B.
                    If Not Appuserlist.Contains(row("Staff_Code")) Then
                        Appuserlist.Add(row("Staff_Code"))
                    End If
                Next
            End If
        End If
        Return Appuserlist
    End Function

    Public Sub ShowSportalNote()

        Dim SportalNoteid As Integer
        Dim NewNote As DataRow
        Dim NotesId As String

        _emailAddresses.Clear()
        _excludedNoteTypes.Clear()

        If Me.lvwNotes.SelectedItems.Count > 0 Then 'show selected clocking note infomation
            ' Only the first selected item is used when several are selected.
            SportalNoteid = Me.lvwNotes.SelectedIndices(0)
            NewNote = Me.lvwNotes.Items(SportalNoteid).Tag

            Me.txtPortalNoteTitle.Text = NewNote.Item("Notes_Title")
            Me.txtNotes.Text = _sqlUtils.HTMLToText(NewNote.Item("Notes_Body"))
            Me.dtClockNoteStart.Value = NewNote.Item("Notes_StartDate")
            Me.dtClockNoteEnd.Value = NewNote.Item("Notes_EndDate")

            NotesId = NewNote.Item("notes_id")

            ' The note id doubles as the attachment folder name for this note.
            Me._attachmentFolder = NotesId

            ' Only type 0 is treated as a department note; any other value takes the staff branch.
            If NewNote.Item("Notes_Type") = 0 Then
                Me.rdNoteToDepartment.Checked = True
                Me._emailAddresses.AddRange(SportalNoteDeptList(NotesId))
                SwitchToDataTable(_departmentTable)
            Else
                Me.rdNoteToStaff.Checked = True
                Me._excludedNoteTypes.AddRange(SportalStaffCodeList(NotesId))
                SwitchToDataTable(_staffTable)
            End If

            LoadNotesDeptOrStaff()
        Else ' empty clocking note object
            ' With nothing selected, both lists are still empty from the clearing above, so the
            ' selection controls load with no codes.
            LoadNotesDeptOrStaff()
            Me.txtclocknote.Text = ""
        End If

        ' Runs after either branch, so the form enters editing whether a note was loaded or not.
        Me.EditNotes()
    End Sub

    Public Function SportalNoteDeptList(ByVal NotesId As String) As List(Of String)

        Dim NoteDept As DataTable = modSportal.Get_SportalTable("SELECT *FROM Sportal_nOTES_SITE_Departments WHERE Notes_id = " &
                                       _sqlUtils.Squote(NotesId))

        Dim NoteDeptList As New List(Of String)

        ' Unlike the mobile user list, department codes are added without a duplicate check, so a
        ' code repeated in the table appears twice.
        If Not NoteDept Is Nothing Then
            If NoteDept.Rows.Count > 0 Then
                For Each row In NoteDept.Rows
                    NoteDeptList.Add(row("site_dep_code"))
                Next
            End If
        End If
        Return NoteDeptList
    End Function

    Public Function SportalStaffCodeList(ByVal NotesId As String) As List(Of String)

        ' Rows are limited to this note, so every code returned is one of the note's assigned staff.
        Dim NoteStaff As DataTable = modSportal.Get_SportalTable("SELECT *FROM Sportal_nOTES_Staff WHERE Notes_Id = " &
                                   _sqlUtils.Squote(NotesId))

        Dim NoteStaffCodeList As New List(Of String)

        If Not NoteStaff Is Nothing Then
            If NoteStaff.Rows.Count > 0 Then
                For Each row In NoteStaff.Rows
                    NoteStaffCodeList.Add(row("Staff_Code"))
                Next
            End If
        End If
        Return NoteStaffCodeList

    End Function

    Private Sub nbtCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub nlGrdStaff_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs)

    End Sub
End Class

End Namespace
