' Builds the leave form's staff list and handles the actions on its staff and request grids.
' LoadStaff fills _leaveLines with one entry per current staff member whose pay group can book
' leave. Double-clicking a staff grid row opens frmLeaveSpecific for the range of dates sharing
' that row's leave value, then refreshes the leave lists. The request handlers send a status
' update to the portal for each ticked, visible request and drop it from grdRequests. They then
' run the queued portal commands under a ProgressDlg.
Imports LoginGlobals.LoginGlobals
Imports WelroDex.Cloud
Imports C1.Win.C1FlexGrid

Imports System.ServiceModel
Imports WelroDex.WebReference

Namespace WelroDex
Partial Public Class frmLeave
    Inherits System.Windows.Forms.Form

    Public Sub LoadStaff()

        Dim PayGroup As clGroups.clPayGroup, day As DateTime, lastDay As DateTime, StaffName As String, DisplayName As String, OnLeave As Boolean

        'Setup Staff Grid, add current staff
        Dim AllowedGroups As New List(Of String)
        Dim AllowedRoles As New List(Of String)

        day = Now
        lastDay = day.AddYears(100)
        ' Uses the pay group in force at this moment. For example, roles A (AllowBook, groups G1,
        ' G2), B (AllowBook, groups G2, G3) and C (not AllowBook) give AllowedGroups G1, G2, G3,
        ' each listed once.
        PayGroup = _comodFiles.Groups.GetPayGroupAt(day)
        AllowedRoles.Clear()

        For n = 0 To PayGroup.Roles.Count - 1
            If PayGroup.Roles(n).AllowBook Then
                AllowedRoles.Add(PayGroup.Roles(n).Name)
                For n1 = 0 To PayGroup.Roles(n).ApplicGroups.Count - 1
                    If AllowedGroups.Contains(PayGroup.Roles(n).ApplicGroups(n1)) Then Continue For
                    AllowedGroups.Add(PayGroup.Roles(n).ApplicGroups(n1))
                Next
            End If
        Next

        ' The list is rebuilt from scratch on every call, after the staff are sorted, so entries
        ' follow the sort order.
        _leaveLines.Clear()
        App.RosterHelpers.CurrentStaff.Sort(True, False)

        For emp = 0 To App.RosterHelpers.CurrentStaff.Count - 1
            If Not AllowedGroups.Contains(App.RosterHelpers.CurrentStaff(emp).PayGroup) Then Continue For

            StaffName = App.RosterHelpers.CurrentStaff(emp).FullName(Not _comodFiles.LocOpts.ShowSurnameLast, False, False, False)
            DisplayName = StaffName
            OnLeave = False

            For leav = 0 To _comodMain.gLeaveDates.Count - 1
                ' Counts only leave dated from now to 100 years ahead whose staff code matches
                ' exactly, with case sensitivity. The first match appends the on-leave text and
                ' stops the search.
                OnLeave = Date.Compare(_comodMain.gLeaveDates(leav).getDateOfLeave, day) >= 0 And _
                    Date.Compare(_comodMain.gLeaveDates(leav).getDateOfLeave, lastDay) <= 0 And _
                    String.Compare(_comodMain.gLeaveDates(leav).getStaffCode, App.RosterHelpers.CurrentStaff(emp).Code, False) = 0
                If OnLeave Then
                    DisplayName = DisplayName & StringTable.StringTable.GetMessageText(771206)
                    Exit For
                End If
            Next

            ' Terminated staff are kept only if they have upcoming leave, and their name gets an
            ' extra prefix. Each entry is the code, a separator text and the display name.
            If OnLeave Or Not App.RosterHelpers.CurrentStaff(emp).IsTerminated Then
                _leaveLines.Add(CStr(App.RosterHelpers.CurrentStaff(emp).Code & StringTable.StringTable.GetMessageText(33444) & IIf(App.RosterHelpers.CurrentStaff(emp).IsTerminated, LookupObjectByIndex(16318) & DisplayName, DisplayName)))
            End If
        Next

    End Sub


    Private Sub StaffGridDoubleClick(sender As Object, e As System.EventArgs)

        Dim frm As frmLeaveSpecific, htr As C1.Win.C1FlexGrid.HitTestInfo, DateVal As String, StaffDate As Date, r As Integer
        Dim dt1 As Date, dt2 As Date, StaffName As String

        ' Works only when the grid has a Leave column and a data row below the header is selected.
        If Not grdStaff.Cols.IndexOf("Leave") >= 0 Then Exit Sub

        If grdStaff.Row < 1 Then Exit Sub

        'Find the row/col of the mouse
        htr = grdStaff.HitTest
        If htr.Row < 0 Or htr.Column < 0 Then Exit Sub

        DateVal = CStr(grdStaff.Rows(grdStaff.Row).Item("Leave"))
        StaffName = CStr(grdStaff.Rows(grdStaff.Row).Item(CStr(LookupObjectByIndex(272256))))

        ' A blank leave value with a staff name present is read from the next row.
        If DateVal Is Nothing Then
            If StaffName <> "" Then DateVal = CStr(grdStaff.Rows(grdStaff.Row + 1).Item("Leave"))
        End If

        StaffDate = CDate(CStr(LookupObjectByIndex(688704)))
        dt1 = Date.MaxValue
        dt2 = CDate(CStr(LookupObjectByIndex(688704)))

        ' Finds the first row whose column 0 fully matches the leave value, then walks down while
        ' Leave stays the same. MinValue dates are skipped. dt1 ends at the earliest date and dt2
        ' at the latest, but dt2 never drops below its starting value. Rows dated 3rd, 5th and 4th
        ' give a dt1 of 3rd.
        r = grdStaff.FindRow(DateVal, 0, 0, False, True, False)
        While r <= grdStaff.Rows.Count - 1
            If Not grdStaff.Rows(r).Item("Leave") = DateVal Then Exit While
            If grdStaff.Rows(r).Item("Date") <> Date.MinValue Then
                If dt1 > grdStaff.Rows(r).Item("Date") Then dt1 = CDate(grdStaff.Rows(r).Item("Date"))
                If dt2 < grdStaff.Rows(r).Item("Date") Then dt2 = CDate(grdStaff.Rows(r).Item("Date"))
            End If
            r = r + 1
        End While

        frm = New frmLeaveSpecific(dt1, dt2, Me, "", DateVal, CStr(LookupObjectByIndex(12132)), True)
        SetStaffCode(frm, DateVal)

        ' Day leave lists are rebuilt only when the dialog returns OK, but staff leaves are
        ' reloaded either way.
        If frm.ShowDialog(Me) = DialogResult.OK Then BuildDayLeaveLists()
        LoadStaffLeaves()
        frm.Dispose()

    End Sub

    Private Sub OpenRequestEnquiry(sender As Object, e As System.EventArgs)

        Dim frm As New frmLeaveRequestEnquiry
        frm.Show()

    End Sub

    Private Sub ProcessRequestUpdates(sender As Object, e As System.EventArgs)

        Dim reqID As String
        Dim frm As ProgressDlg

        If Not modSportal.SiteUsingPortal(modSportal.SiteCodeForSportal()) Then Exit Sub

        ' The upper bound is fixed when the loop starts, but RemoveItem shifts later rows up. The
        ' inner Do therefore re-checks the same index after each removal, and leaves with Exit For
        ' once the index passes the last row. A failed send keeps the row and moves on.
        For i = 1 To grdRequests.Rows.Count - 1
            Do
                If i > grdRequests.Rows.Count - 1 Then Exit For
                ' Skips rows that are unticked in column 0 or hidden.
                If Not CBool(grdRequests(i, 0) And grdRequests.Rows(i).Visible) Then Exit Do

                reqID = CStr(grdRequests(i, CStr(LookupObjectByIndex(67428))))

                ' Rows whose status already contains the given text are removed without being
                ' sent.
                If grdRequests(i, CStr(LookupObjectByIndex(114424))).ToString.Contains(CStr(LookupObjectByIndex(147072))) Then
                    grdRequests.RemoveItem(i)
                ElseIf modSportal.Send_UpdateLeaveRequestStatus(Me, CInt(reqID), CStr(LookupObjectByIndex(67422)), "", "", True, Cloud.Session.modSession.DisableChangesToDataOnServer) Then
                    grdRequests.RemoveItem(i)
                Else
                    Exit Do
                End If
            Loop
        Next

        ' Runs the portal commands queued by the sends, even when no row was sent.
        frm = New ProgressDlg(StringTable.StringTable.GetMessageText(687742), AddressOf DelegateCache.Instance.ProcessBatchCommands, True)
        Helpers2.SkinModule.SkinFormAndFitScreen(frm, True)
        frm.ShowDialog()

    End Sub

    Private Sub SendLeaveRequestStatuses(sender As Object, e As System.EventArgs)

        Dim reqID As String, x As String

        If Not modSportal.SiteUsingPortal(modSportal.SiteCodeForSportal()) Then Exit Sub

        ' Nothing is sent without a rejection reason; an empty reply shows a message and stops.
        x = Helpers2.SkinModule.PromptInput("Please enter reason for rejection", "Rejection", CStr(LookupObjectByIndex(771314)))

        If x = "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(688030), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        For i1 = 1 To grdRequests.Rows.Count - 1
            Do
                If i1 > grdRequests.Rows.Count - 1 Then Exit For
                If Not CBool(grdRequests(i1, 0) And grdRequests.Rows(i1).Visible) Then Exit Do

                reqID = CStr(grdRequests(i1, CStr(LookupObjectByIndex(67428))))

                If grdRequests(i1, StringTable.StringTable.GetMessageText(114424)).ToString.Contains(CStr(LookupObjectByIndex(576372))) Then
                    grdRequests.RemoveItem(i1)
                ElseIf modSportal.Send_UpdateLeaveRequestStatus(Me, CInt(reqID), StringTable.StringTable.GetMessageText(23586), "", x, True, Cloud.Session.modSession.DisableChangesToDataOnServer) Then
                    grdRequests.RemoveItem(i1)
                Else
                    Exit Do
                End If
            Loop
        Next

        'Show updating progress bar
        Dim obj As New Stopwatch
        obj.Start()

        Dim frm As ProgressDlg = New ProgressDlg(StringTable.StringTable.GetMessageText(687742), AddressOf DelegateCache.Instance.RunBatchCheckOne, True)
        Helpers2.SkinModule.SkinFormAndFitScreen(frm, True)
        frm.ShowDialog()
        obj.Stop()

    End Sub


    Private Sub ShowPortalProgress(sender As Object, e As System.EventArgs)
        Dim frm As ProgressDlg

        If modSportal.SiteUsingPortal(modSportal.SiteCodeForSportal()) Then
            ' Reloads the requests grid behind a progress dialog, and only for sites that use the
            ' portal.
            frm = New ProgressDlg(StringTable.StringTable.GetMessageText(771384), AddressOf ReloadRequestsGrid, True)
            Helpers2.SkinModule.SkinFormAndFitScreen(frm, True)
            frm.ShowDialog()
        End If

    End Sub

    ''' <summary>
    ''' Reads a date from a portal data row; an empty cell gives Date.MinValue.
    ''' </summary>
    Private NotInheritable Class PortalDates
        Public Shared Function GetDateValue(ByVal value As Object) As Date
            If value Is Nothing OrElse IsDBNull(value) Then Return Date.MinValue
            Return CDate(value)
        End Function
    End Class

    ''' <summary>
    ''' The work the progress dialog runs after leave requests are changed: the portal commands
    ''' queued by those changes are sent.
    ''' </summary>
    Private NotInheritable Class DelegateCache
        ''' <summary>
        ''' A single shared instance, so the progress dialogs bind their AddressOf delegates to the
        ''' same object.
        ''' </summary>
        Public Shared ReadOnly Instance As New DelegateCache

        Public Sub ProcessBatchCommands()
            modSportal.ProcessBatchCommands()
        End Sub

        ''' <summary>
        ''' Does the same work as ProcessBatchCommands.
        ''' </summary>
        Public Sub RunBatchCheckOne()
            ProcessBatchCommands()
        End Sub

        Public Sub RunBatchTwo()
            ProcessBatchCommands()
        End Sub
    End Class
End Class
End Namespace
