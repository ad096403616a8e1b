' Fills and maintains the roster clock list screen. Staff entries collected by AddStaffToList go
' into a primary (clocked in) or secondary list, and are then laid out in list views in one or two
' columns. Each entry's registration status travels as the row image or as a suffix on the
' sub-item text, and GetRowStatus and ParseStatusFromSubItem read it back. AttemptSecureAccess
' gates the admin and clock-time screens behind user permissions, pausing the fingerprint timer
' and capture while a dialog is open and refreshing the staff list afterwards. Other handlers
' update the time label and open print options for the current staff report.
Imports ObsaTo
Imports GlobalVariables

Namespace WelroDex
Partial Public Class frmNewLookClockListForRoster
    Inherits System.Windows.Forms.Form

    '=========================================================================================
    Private Sub AddStaffToVisibleLists(ByVal lvList As NewListView, ByVal staffList As List(Of RosterListHolder.RosterEntry))

        '------------------------------------
        If staffList.Count = 0 Then
            ' With no entries the list view is left untouched, including its existing columns.
            Return
        End If
        '------------------------------------
        Dim lvi As ListViewItem = AddStaffToAList(lvList, staffList(0))

        '------------------------------------
        Dim iColCount As Integer = MeasureFittingColumns(lvList, staffList.Count)

        '------------------------------------
        Dim IsTwoCols = staffList.Count > iColCount

        '------------------------------------
        lvList.Columns.Clear()
        ' The first entry is already a row at this point, so in two-column mode entry 1 can be
        ' attached to it as a sub-item. Two columns are used only when there are more entries than
        ' MeasureFittingColumns returns for this list.
        lvList.Columns.Add("")

        '------------------------------------
        If IsTwoCols Then

            '------------------------------------
            lvList.Columns.Add("")
            '------------------------------------
            lvList.AutoSizeCols()

            '------------------------------------
            If staffList.Count = 1 Then ' 1 col required. nothing else to do
                Return
            End If

            '------------------------------------
            SetRowSubItems(lvi, staffList(1))
            '------------------------------------
            For m = 2 To staffList.Count - 1 Step 2
                ' Entries are paired into rows: with five entries the rows are (0,1), (2,3) and
                ' (4), each odd index going into the second column.
                Dim lviNewCol As ListViewItem = AddStaffToAList(lvList, staffList(m))
                ' An odd total leaves the last row with only its first column filled.
                If m + 1 < staffList.Count Then
                    SetRowSubItems(lviNewCol, staffList(m + 1))
                End If
            Next

        Else

            lvList.AutoSizeCols()
            '------------------------------------
            For m = 1 To staffList.Count - 1
                ' In one-column mode each remaining entry becomes its own row, in list order.
                AddStaffToAList(lvList, staffList(m))
            Next

        End If

    End Sub

    ''' <summary>
    ''' Adds one entry as a new row and returns the item from Items.Add, so callers can attach a
    ''' second-column sub-item to it.
    ''' </summary>
    Private Function AddStaffToAList(ByVal lvList As NewListView, ByVal entry As RosterListHolder.RosterEntry) As ListViewItem

        Dim Person = entry
        Dim ImageIndex As Integer

        ' NOTE: Currently images are only supported for the first column under "two column" age
        ' The image apears as a different background colour, not in the column itself so the second column does not need images too
        ImageIndex = -1
        ' Any non-zero status shows image 0, which GetRowStatus later reads back as FINGERPRINT;
        ' status zero leaves no image (-1).
        If Person.Status <> 0 Then
            ImageIndex = 0
        End If
        '-----------------------------------------------------------------

        Dim lviAdd As New ListViewItem(Person.DisplayName, ImageIndex)
        ' The identifier in Tag ties the row to the staff member independently of the displayed
        ' name.
        lviAdd.Tag = Person.Identifier

        Return lvList.Items.Add(lviAdd)

    End Function

    ''' <summary>
    ''' Fills the second column of an existing row with an entry's name, followed by a status
    ''' suffix, so the status travels as text rather than as an image.
    ''' </summary>
    Private Sub SetRowSubItems(ByVal lvi As ListViewItem, ByVal entry As RosterListHolder.RosterEntry)

        '------------------------------------
        If nlvClockedIn.UseLast2CharsOfSubItemAsImageIndex Then
        End If

        If nlvClockedOut.UseLast2CharsOfSubItemAsImageIndex Then
        End If

        '------------------------------------
        Dim Person = entry
        '------------------------------------
        Dim SubItemIndex = -1

        ' Only FINGERPRINT gets index 0; every other status keeps -1 and takes the alternative
        ' suffix.
        Select Case Person.Status
            Case RegistrationStatus.FINGERPRINT
                SubItemIndex = 0
        End Select

        ' ParseStatusFromSubItem reads the last two characters of this text back as a number,
        ' where 0 means FINGERPRINT. The new sub-item's Tag holds the identifier just as the row's
        ' Tag does.
        lvi.SubItems.Add(Person.DisplayName & If(SubItemIndex = -1, CStr(GetObjectById(114552)), SubItemIndex.ToString(CStr(GetObjectById(80660))))).Tag = Person.Identifier

        Person = Nothing

    End Sub

    '=========================================================================================
    Protected Sub RefreshTime()

        ' Reading the clock once keeps both formatted parts of the label consistent with each
        ' other.
        Dim dNow = DateTime.Now
        nlbTime.Text = dNow.ToString(CStr(GetObjectById(631830))) & CStr(GetObjectById(16830)) & Format(dNow, CStr(GetObjectById(222032))).ToUpper()

    End Sub
    '=========================================================================================
    Protected Sub AddStaffToList(ByVal Code As String, ByVal Name As String, RegistrationStatus As RegistrationStatus, ByVal IsClockedIn As Boolean)

        '------------------------------------
        If IsClockedIn Then
            ' Clocked-in staff go to the primary list and everyone else to the secondary list, and
            ' arrival order here becomes layout order later.
            _staffLists.PrimaryEntries.Add(New RosterListHolder.RosterEntry(Code, Name, RegistrationStatus))
        Else
            _staffLists.SecondaryEntries.Add(New RosterListHolder.RosterEntry(Code, Name, RegistrationStatus))
        End If

    End Sub


    ''' <summary>
    ''' Reverses the image choice made in AddStaffToAList: image 0 maps to FINGERPRINT and anything
    ''' else to UNREGISTERED, so only those two statuses come back.
    ''' </summary>
    Private Function GetRowStatus(ByVal lvi As ListViewItem) As RegistrationStatus

        If lvi.ImageIndex = 0 Then
            GetRowStatus = RegistrationStatus.FINGERPRINT

        Else
            GetRowStatus = RegistrationStatus.UNREGISTERED

        End If

    End Function


    Public Sub StopCapturing(ByVal Pretend As Boolean)

    End Sub

    Public Sub StartCapturing()

    End Sub


    ''' <summary>
    ''' Runs a protected action modally. The fingerprint timer and capture are stopped and the form
    ''' disabled first, and all of them are restored afterwards whichever branch ran.
    ''' </summary>
    Protected Sub AttemptSecureAccess(ByVal AccessType As AccessProtectedOptions)

        tmrProcessFP.Enabled = False
        ' _isInitialized stays True for the whole call and is reset only at the end.
        _isInitialized = True

        StopCapturing(False)

        ' For a system engineer the API object's debug window is opened when that object exists,
        ' and any exception it throws is ignored so the access flow continues.
        If _comodFiles.Access.LoggedInAsSystemEngineer Then
            If _comodMain.BridaToAPIv2_0 IsNot Nothing Then
                Try
                    _comodMain.BridaToAPIv2_0.ShowDebugWindow()
                Catch ex As Exception
                End Try
            End If
        End If

        Me.Enabled = False

        Select Case AccessType

            ' The admin screen opens for a user with either permission or admin rights; otherwise
            ' a message is shown.
            Case AccessProtectedOptions.ADMIN_SECTION
                ' Access is granted with either permission, or to an administrator.
                If _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) OrElse
                   _comodFiles.Access.Allowed(enumUserPerm.SUBMIT_TIMESHEETS) OrElse
                   _comodFiles.Access.IsAdmin() Then

                    Dim frmAdminScreen As New frmAdmin()
                    If Not frmAdminScreen.IsDisposed Then
                        frmAdminScreen.ShowDialog(Me)
                    End If
                    frmAdminScreen.Dispose()

                Else
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(211308), MsgBoxStyle.OkOnly, Nothing)
                End If

            ' These options take no action here and fall straight through to the restore steps.
            Case AccessProtectedOptions.SUBMIT_TIME_SHEET,
                 AccessProtectedOptions.END_OF_DAY,
                 AccessProtectedOptions.STAFF_NOTES,
                 AccessProtectedOptions.NEW_LOOK_GENERAL,
                 AccessProtectedOptions.NEW_LOOK_DELETE_FINGERPRINT

            Case AccessProtectedOptions.NEW_LOOK_EDIT_CLOCK_TIMES
                ' Clock-time editing is allowed by either permission, or for any user who is not
                ' explicitly denied modifying clock times.
                If _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) OrElse
                   _comodFiles.Access.Allowed(enumUserPerm.SUBMIT_TIMESHEETS) OrElse
                   Not _comodFiles.Access.Allowed(enumUserPerm.DENY_MODIFY_CLOCK_TIMES) Then

                    Dim frmClockTimes As New frmNewLookClockTimes()
                    frmClockTimes.ShowDialog(Me)

                Else
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetObjectById(211308)), MsgBoxStyle.OkOnly, Nothing)
                End If

        End Select

        ' Restores the form and fingerprint timer that were disabled at the start.
        Me.Enabled = True
        tmrProcessFP.Enabled = True

        ' Capture restarts unless the clocking method is FACE, though kiosk mode restarts it
        ' regardless.
        If _comodFiles.LocOpts.Time.ClockingMethod <> modEnums.enmClockMethod.FACE OrElse _comodMain.gbKioskMode Then
            StartCapturing()
        End If

        ' The staff list is rebuilt after the dialog closes. The housekeeping timer, which
        ' EditClockTimesClick disables before calling here, is turned back on.
        RefreshStaffList(False)
        tmrHousekeep.Enabled = True
        _isInitialized = False

    End Sub

    Private Function ParseStatusFromSubItem(ByVal subItem As ListViewItem.ListViewSubItem) As RegistrationStatus

        If Integer.Parse(subItem.Text.Substring(subItem.Text.Length - 2)) = 0 Then
            ParseStatusFromSubItem = RegistrationStatus.FINGERPRINT
        Else
            ParseStatusFromSubItem = RegistrationStatus.UNREGISTERED
        End If

    End Function

    '=======================================================================================
    Private Sub EditClockTimesClick(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Housekeeping stays paused until the end of AttemptSecureAccess.
        tmrHousekeep.Enabled = False

        Me.AttemptSecureAccess(AccessProtectedOptions.NEW_LOOK_EDIT_CLOCK_TIMES)

    End Sub

    '=========================================================================================
    Private Sub PrintReportClick(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim oPrintDataMain As New clPrintData,
            oPrintDataHeader As clPrintData, oPrintDataFooter As clPrintData

        Dim sFooter As String, sHeader As String

        oPrintDataHeader = New clPrintData()
        oPrintDataFooter = New clPrintData()

        ' The options form appears only when BuildPrintSections succeeds for the current staff;
        ' otherwise an information message is shown.
        If RosterPrinting3.PrintReports.BuildPrintSections(Me, oPrintDataMain, oPrintDataHeader, oPrintDataFooter, App.RosterHelpers.CurrentStaff, New List(Of String)) Then

            Dim dNow As DateTime = DateTime.Now
            ' The footer text ends with the time of printing.
            sFooter = CStr(GetObjectById(631866)) & dNow.ToString(CStr(GetObjectById(439274)))

            sHeader = StringTable.StringTable.GetMessageText(631892)

            ' The footer data and header text are cleared here, so the options form receives no
            ' footer sections and an empty header.
            oPrintDataFooter = Nothing
            sHeader = ""

            Dim frmPrintOptions As New DataLibrary.PrintOptionsForm(StringTable.StringTable.GetMessageText(631962), CStr(GetObjectById(631996)), sFooter, oPrintDataMain, New ObsaTo.Core.CustomisedAward, False, False, CStr(GetObjectById(632030)), oPrintDataHeader, Nothing, False, "", True, True, True, oPrintDataFooter, sHeader, False)

            ' The ShiftsChanged handler lets the print form rebuild per-item sections while it is
            ' open. It is detached after the dialog closes and before Dispose.
            AddHandler frmPrintOptions.ShiftsChanged, AddressOf RosterPrinting3.PrintReports.AddPerItemSections

            Me.Invalidate()

            frmPrintOptions.chkPrintNames.Text = CStr(GetObjectById(632078))
            frmPrintOptions.showDeptsPanel(True)

            frmPrintOptions.ShowDialog(Me)

            RemoveHandler frmPrintOptions.ShiftsChanged, AddressOf RosterPrinting3.PrintReports.AddPerItemSections
            frmPrintOptions.Dispose()

        Else
            MessageBox.Show(Me, CStr(GetObjectById(632136)), StringTable.StringTable.GetMessageText(547018),
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Information)

        End If

        ' The form is repainted after either outcome.
        Me.Invalidate()

    End Sub

End Class
End Namespace
