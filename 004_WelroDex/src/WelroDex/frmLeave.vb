' Handles the leave form: it loads staff leave dates and, when the site's portal is live, fills a
' grid with leave requests fetched from the portal. LoadRequestsGrid picks request states from the
' filter check boxes, drops requests from staff outside the current staff list, and keeps
' collision data on btnShowCollisions. GetLeaveCollisions finds other staff with split leave in a
' date range. The shared helpers give late-bound callers typed access to controls and values on
' this form and on other forms.
Imports WelroDex.clsLeaveDates
Imports ObsaTo

Namespace WelroDex
Partial Public Class frmLeave
    Inherits System.Windows.Forms.Form

    Private WithEvents PrintDoc As System.Drawing.Printing.PrintDocument
    Public WithEvents ChkBooked As System.Windows.Forms.CheckBox
    Public WithEvents chkShowPendingApproval As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Hides the requests tab when the portal is not live, so the requests grid is only filled for
    ''' live sites.
    ''' </summary>
    Public Sub LoadLeaveDates(ByVal Staff As clStaff, ByVal FormObj As Form, ByVal ForYear As String, ByVal LockFile As Boolean)
        _comodMain.LoadLeaveDates(Staff, FormObj, ForYear, LockFile, True)
        If modSportal.SitePortalIsLive(GetSportalSiteCode()) Then
            LoadRequestsGrid()
        Else
            TabControl1.TabPages.Remove(tpRequests)
        End If

    End Sub

    ''' <summary>
    ''' The base form returns Nothing; a derived form can override this to supply the second grid
    ''' that LoadRequestsGrid fills during a capture.
    ''' </summary>
    Protected Overridable Function GetNewLookBookedLeaveRequestsGrid() As C1.Win.C1FlexGrid.C1FlexGrid

        Return Nothing

    End Function

    ''' <summary>
    ''' Returns, for each staff code other than ExcludeStaffCode, the distinct dates in the range on
    ''' which that staff member has leave with a split count above zero. For example, A on the 3rd
    ''' twice with split count 1, B on the 4th with split count 0, and an excluded C give {A:
    ''' [3rd]}.
    ''' </summary>
    Public Function GetLeaveCollisions(ByVal FromDate As Date, ByVal ToDate As Date, ByVal ExcludeStaffCode As String) As SortedList(Of String, List(Of Date))

        Dim Ret As New SortedList(Of String, List(Of Date))

        Dim lstLeaveDates As List(Of clsLeaveDate)
        lstLeaveDates = _comodMain.gLeaveDates.getLeaveFromDates(FromDate, ToDate)

        'now loop through all the leave dates within the date range
        For iLoop = 0 To lstLeaveDates.Count - 1
            ' Only the date part is kept, so entries on the same day at different times count
            ' once.
            Dim dtDateofLeave As Date = lstLeaveDates(iLoop).getDateOfLeave.Date
            Dim sStaffCode As String = lstLeaveDates(iLoop).getStaffCode

            'if Staff has leave split against leave on this date they have a collision check
            If lstLeaveDates(iLoop).getSplitCount > 0 AndAlso Not String.Equals(sStaffCode, ExcludeStaffCode) Then
                If Not Ret.ContainsKey(sStaffCode) Then Ret.Add(sStaffCode, New List(Of Date))
                If Not Ret(sStaffCode).Contains(dtDateofLeave) Then Ret(sStaffCode).Add(dtDateofLeave)
            End If
        Next

        Return Ret

    End Function

    ''' <summary>
    ''' Despite its name, StaffCodes holds request state texts used to filter the portal query, not
    ''' staff codes.
    ''' </summary>
    Public Sub LoadRequestsGrid(Optional ByVal OverRideCode As String = "")

        Dim StaffCodes As New List(Of String)

        If OverRideCode = "" Then
            ' During a capture, all four states are requested whatever the check boxes show.
            If AppSettings.ControlHelpers.CaptureInProgress OrElse chkApproved.Checked Then StaffCodes.Add(StringTable.StringTable.GetMessageText(67422))
            If AppSettings.ControlHelpers.CaptureInProgress OrElse chkShowPendingApproval.Checked Then StaffCodes.Add(StringTable.StringTable.GetMessageText(52328))
            If AppSettings.ControlHelpers.CaptureInProgress OrElse ChkBooked.Checked Then StaffCodes.Add(StringTable.StringTable.GetMessageText(23612))
            If AppSettings.ControlHelpers.CaptureInProgress OrElse chkDeclined.Checked Then StaffCodes.Add(StringTable.StringTable.GetMessageText(23586))

            ' With no box ticked, two boxes are ticked and a default pair of states is used, so
            ' the query always has at least one state.
            If StaffCodes.Count = 0 Then
                chkApproved.Checked = True
                chkShowPendingApproval.Checked = True
                StaffCodes.Add(StringTable.StringTable.GetMessageText(52328))
                StaffCodes.Add(StringTable.StringTable.GetMessageText(770258))
            End If
        Else
            ' An OverRideCode replaces every check-box choice with that single value.
            StaffCodes.Clear()
            StaffCodes.Add(OverRideCode)
        End If

        Dim dtRequests As DataTable = modSportal.Get_LeaveRequestsFromSportal(StaffCodes, False, False, False)

        Dim CurrentRow As Integer
        Dim StaffCode As String

        ' The loop runs backwards so that RemoveAt does not shift the rows still to be visited.
        For CurrentRow = dtRequests.Rows.Count - 1 To 0 Step -1

            StaffCode = dtRequests.Rows(CurrentRow)("StaffCode")

            'if not what we are lookin for - remove it
            If App.RosterHelpers.CurrentStaff.IndexOf(StaffCode, False) = -1 Then
                dtRequests.Rows.RemoveAt(CurrentRow)
            End If

        Next CurrentRow

        ' This block runs only while RowCount is negative. Once RowCount is set from the site's
        ' leave count limit, later calls skip it unless that limit is itself negative.
        If RowCount < 0 Then
            RowCount = modSportal.Get_LeaveCountLimit(GetSportalSiteCode())
            btnShowCollisions.Visible = (RowCount > 0)

            ' The button is made visible whenever any request remains, even when no collisions are
            ' found.
            If dtRequests Is Nothing = False AndAlso dtRequests.Rows.Count > 0 Then

                Dim LeaveCollisions As New SortedList(Of String, SortedList(Of String, List(Of Date)))

                Dim obj As Object
                For Each obj In dtRequests.Rows
                    Dim dtFrom As Date
                    dtFrom = PortalDates.GetDateValue(obj("From"))
                    Dim dtTo As Date
                    dtTo = PortalDates.GetDateValue(obj("To"))
                    Dim sKey As String = obj(StringTable.StringTable.GetMessageText(67428))
                    Dim sStaffCode As String = obj("StaffCode")
                    ' The requesting staff member is excluded, so only other staff's split leave
                    ' in the request's range counts. The first row with a given key wins, and
                    ' later rows with the same key are ignored.
                    Dim StaffCollisions As SortedList(Of String, List(Of Date)) = GetLeaveCollisions(dtFrom, dtTo, sStaffCode)
                    If StaffCollisions.Count > 0 Then
                        If Not LeaveCollisions.ContainsKey(sKey) Then LeaveCollisions.Add(sKey, StaffCollisions)
                    End If
                Next

                ' The collision map is kept on the button's Tag so that the button's handler can
                ' read it later.
                btnShowCollisions.Tag = LeaveCollisions
                btnShowCollisions.Visible = True

            End If
        End If

        Dim State As String

        If AppSettings.ControlHelpers.CaptureInProgress Then
            ' The copy starts aligned with dtRequests row by row. Each index is then removed from
            ' exactly one of the two tables, which splits the rows: states in RequestStates stay
            ' in dtRequests and all others go to dtOtherRequests. Walking backwards keeps the
            ' lower indexes aligned in both tables.
            Dim dtOtherRequests As DataTable = dtRequests.Copy()
            Dim RequestStates As List(Of String) = New String() {StringTable.StringTable.GetMessageText(52328), StringTable.StringTable.GetMessageText(67422)}.ToList

            Dim RowIndex As Integer
            For RowIndex = dtRequests.Rows.Count - 1 To 0 Step -1
                State = dtRequests.Rows(RowIndex)(StringTable.StringTable.GetMessageText(67392))
                If RequestStates.Contains(State) Then
                    dtOtherRequests.Rows.RemoveAt(RowIndex)
                Else
                    dtRequests.Rows.RemoveAt(RowIndex)
                End If
            Next RowIndex

            Call LoadLeaveGrid(grdRequests, dtRequests)
            Call LoadLeaveGrid(Me.GetNewLookBookedLeaveRequestsGrid(), dtOtherRequests)
        Else
            Call LoadLeaveGrid(grdRequests, dtRequests)
        End If

        ' The message is shown whenever requests remain in dtRequests after filtering.
        If dtRequests Is Nothing = False AndAlso dtRequests.Rows.Count > 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(770266), MsgBoxStyle.OkOnly, Nothing)
        End If

    End Sub

    Private Sub FormLoad(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Skips the runtime setup when the form is open in the designer.
        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then Exit Sub

        Control.CheckForIllegalCrossThreadCalls = False
        ' The form's original Top and Left are kept in CurrentPage and PageCount before the form
        ' is moved far off-screen.
        CurrentPage = Me.Top
        PageCount = Me.Left
        Me.Top = -10000
        Me.Left = -10000

        ' The from-date starts one day before the first unsubmitted date; for example, a first
        ' unsubmitted date of the 10th gives the 9th.
        dtLeaveFrom.Value = DateAdd(DateInterval.Day, -1, App.RosterHelpers.FindFirstUnsubmittedDate())

    End Sub

    ''' <summary>
    ''' These shared helpers wrap calls and casts for late-bound callers. Each DirectCast throws
    ''' InvalidCastException if the object is not of the named type.
    ''' </summary>
    Friend Shared Function LookupObjectByIndex(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Sub InvalidateControl(ByVal control As Object)
        Global.Availability.Dialogs.AvailabilityForm.InvalidateControl(control)
    End Sub

    Friend Shared Sub SetCheckBoxChecked(ByVal target As Object, ByVal value As Boolean)
        Global.App.RosterSelection.DayGroupForm.SetCheckBoxChecked(target, value)
    End Sub

    Friend Shared Sub SetControlEnabled(ByVal control As Object, ByVal enabled As Boolean)
        Global.Availability.Dialogs.AvailabilityForm.SetControlEnabled(control, enabled)
    End Sub

    Friend Shared Sub SetControlVisible(ByVal control As Object, ByVal visible As Boolean)
        Global.Availability.Dialogs.AvailabilityForm.SetControlVisible(control, visible)
    End Sub

    ''' <summary>
    ''' This helper and GetCloseButton and GetShowClockCheckBox cast to ClockOnRoleReport, not to
    ''' this form.
    ''' </summary>
    Friend Shared Function GetBookedLeaveCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, ClockOnRoleReport).chkBookedLeave
    End Function

    Friend Shared Function GetBtnBlockSportalDates(ByVal target As Object) As Object
        Return DirectCast(target, frmLeave).btnBlockSportalDates
    End Function

    Friend Shared Function GetButApprove(ByVal target As Object) As Object
        Return DirectCast(target, frmLeave).butApprove
    End Function

    Friend Shared Function GetCheckBoxChecked(ByVal target As Object) As Boolean
        Return DirectCast(target, CheckBox).Checked
    End Function

    Friend Shared Function GetChkIncludeUnavailability(ByVal target As Object) As Object
        Return DirectCast(target, frmLeave).chkIncludeUnavailability
    End Function

    Friend Shared Function GetCloseButton(ByVal target As Object) As Object
        Return DirectCast(target, ClockOnRoleReport).butClose
    End Function

    Friend Shared Function GetShowClockCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, ClockOnRoleReport).chkShowClock
    End Function

    Friend Shared Sub SetStaffCode(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmLeaveSpecific).StaffCode = DirectCast(value, String)
    End Sub

    Friend Shared Function GetStaffCode(ByVal target As Object) As Object
        Return DirectCast(target, clsLeaveDate).getStaffCode
    End Function

    Friend Shared Function GetSportalSiteCode() As String
        Return Global.WelroDex.modSportal.SiteCodeForSportal()
    End Function

    Friend Shared Function GetLeaveDate(ByVal leaveDate As Object) As Date
        Return DirectCast(leaveDate, Global.WelroDex.clsLeaveDates.clsLeaveDate).getDateOfLeave
    End Function

    ''' <summary>
    ''' The includeTerminated value is passed straight to IndexOf, which returns -1 when the code is
    ''' not found, as LoadRequestsGrid relies on.
    ''' </summary>
    Friend Shared Function GetStaffIndex(ByVal staff As Object, ByVal staffCode As Object, ByVal includeTerminated As Boolean) As Integer
        Return DirectCast(staff, Global.WelroDex.clStaff).IndexOf(CStr(staffCode), includeTerminated)
    End Function

    Friend Shared Function IsSystemEngineerAccess(ByVal access As Object) As Boolean
        Return DirectCast(access, Global.WelroDex.clAccess).IsSystemEngineer
    End Function

    ' The back colour of the highlighted cells in the staff-on-leave dialog.
    Friend Shared Function GetHighlightColor() As Color
        Return Color.Yellow
    End Function
End Class
End Namespace
