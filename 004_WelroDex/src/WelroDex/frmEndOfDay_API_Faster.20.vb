' Rebuilds and maintains an end-of-day timesheet form for one day, and handles its lock-day
' button, a saved display option and per-department sales totals. RebuildDayNotes is the main
' path: it builds roster strips and headers, can reload leave through populateLeave, decides which
' departments have activity and passes that to UpdateDay, then tidies the shifts, may warn about
' staff still clocked in, and fills the notes box. The form's fields tie these methods together,
' chiefly mtTimesheetStartDate, miDayIndexBase14, _roster, mTimesheetAPIv2_0 and
' msDepartmentFilter. LoadSalesbyDepartment writes a sales value into the grid only when it
' differs, and then sets mbChanged.
Option Strict Off
Option Explicit On
Imports ObsaTo.Core

Imports WelroDex

Namespace WelroDex
Partial Public Class frmEndOfDay_API_Faster
    Inherits System.Windows.Forms.Form


    Private Sub chkHideRoleDept_Click(sender As Object, e As EventArgs)
        ' The stored local options are read back first, so only HideRoleDept changes before they
        ' are written out again.
        _comodSerialise.ReadLocOpts(Me, "", "")
        _comodFiles.LocOpts.Time.HideRoleDept = Me.chkHideRoleDept.Checked
        _comodSerialise.WriteLocOpts(Me)                                'save local options    
        Me.Refresh()
    End Sub

    Public Sub populateLeave()
        Dim idteStartDate As Date = _roster.StartDate
        Dim idteEndDate As Date = _roster.EndDate


        ' The global leave list is cut to the roster's StartDate to EndDate range before the
        ' handler fills this form as a normal roster.
        Dim leaveHandler As New clsLeaveHandler(_roster, _comodMain.gLeaveDates.MakeFilteredListByDateRange(idteStartDate, idteEndDate))
        leaveHandler.PopulateLeave(Me, modEnums.enumRosterType.NORMAL_ROSTER, False)
    End Sub

    ''' <summary>
    ''' bLoadLeave only controls whether leave dates are reloaded; the rest of the rebuild runs
    ''' either way.
    ''' </summary>
    Private Sub RebuildDayNotes(ByVal bLoadLeave As Boolean)
        Dim dteDay As Date
        Dim lstDepartments As List(Of String)
        Dim bHasActivity As Boolean
        Dim sDepartment As String
        Dim iIndex As Integer
        Dim iStaff As Integer
        Dim bClockedIn As Boolean
        Dim sNotes As String
        Dim iDept As Integer
        Dim iSelector As Integer

        ' The shown day is the timesheet start plus miDayIndexBase14, so a Monday start with index
        ' 3 gives Thursday; the notes and RemoveOverlappingShifts use this same date.
        dteDay = mtTimesheetStartDate.AddDays(miDayIndexBase14)
        For iSelector = 0 To SHIFT_SELECTOR_COUNT - 1
            BuildRosterStrips(iSelector, dteDay)
        Next

        AddHeaderLabel(StringTable.StringTable.GetMessageText(29224), ContentAlignment.MiddleLeft, 4, 106, True)
        ' This header is placed 50 pixels to the right of the previous-day button's right edge.
        AddHeaderLabel(StringTable.StringTable.GetMessageText(236348), ContentAlignment.MiddleCenter, GetControlRight(GetPreviousDayButton(Me)) + 50, 60, True)
        AddHeaderLabel(StringTable.StringTable.GetMessageText(236392), ContentAlignment.MiddleCenter, 120 + ColumnWidth + 15, 40, False)
        _isInitialised = True

        ' Leave is reloaded only when leave booking is enabled and the caller asks for it.
        If _comodMain.gLeaveBookingEnabled() Then
            If bLoadLeave Then
                _comodMain.LoadLeaveDates(App.RosterHelpers.CurrentStaff, Me, RosterDate.Year.ToString(), False, True)
                populateLeave()
            End If
        End If

        lstDepartments = GetEndofDayFilteredDepts()
        bHasActivity = False
        If _comodFiles.GarviDex.EndOfDayByDepartment AndAlso lstDepartments.Count > 0 Then
            ' The loop walks backwards so that RemoveAt does not shift departments it has not
            ' checked yet; a department is dropped when HideHoursForStaff returns False.
            For iIndex = lstDepartments.Count - 1 To 0 Step -1
                bHasActivity = HideHoursForStaff(lstDepartments(iIndex))
                If Not bHasActivity Then
                    lstDepartments.RemoveAt(iIndex)
                End If
            Next
            ' The flag is reset from what survives, because after the loop it only holds the
            ' result for index 0; for example, three departments with only the last one active
            ' leave one entry, and the flag becomes True.
            If lstDepartments.Count > 0 Then
                bHasActivity = True
            End If
        Else
            ' Without per-department mode a single day-wide check decides activity, and the
            ' department list goes on unfiltered.
            bHasActivity = HideHoursForDay()
        End If

        TimesheetUtilsv2_0.modAPITimesheetFillv2_0.UpdateDay(mTimesheetAPIv2_0, Cloud.Session.modSession.Username, _comodFiles.StaffAPI, lstDepartments, mtTimesheetStartDate, miDayIndexBase14, _roster, _clockTimes, ClockTimesAlternate, bHasActivity, False, _clockDay, _comodFiles.GarviDex, _comodFiles.SiteSettings, GetGroupAt(_comodFiles.Groups, mtTimesheetStartDate), Nothing)
        ' Clamping and overlap removal run after UpdateDay, so they work on the freshly updated
        ' timesheet.
        ClampShiftsToBusinessHours()
        RemoveOverlappingShifts(mTimesheetAPIv2_0, mtTimesheetStartDate.AddDays(miDayIndexBase14))
        ConfigureSalesGrid(True)

        If _comodFiles.SiteSettings.TCP.DefaultPays.DefaultMethod <> 0 Then
            If Not DayIsConfirmed Then
                ' The clocked-in check runs only when a default pay method is set, the day is not
                ' confirmed and RosterDate is today's date.
                If DateDiff(DateInterval.Day, RosterDate, Now) = 0 Then
                    For iStaff = 0 To GetStaffEntryCount(App.RosterHelpers.CurrentStaff) - 1
                        If Not IsStaffTerminated(App.RosterHelpers.CurrentStaff(iStaff)) Then
                            If Not RosterRules2.StaffRosterHelpers.IsHiddenOnEod(Cloud.Session.modSession.Username, App.RosterHelpers.CurrentStaff(iStaff).Code) Then
                                bClockedIn = False
                                If SkipValidation Then
                                    ' Clock state comes from ClockTimesAlternate when
                                    ' SkipValidation is set, and from _clockTimes otherwise.
                                    bClockedIn = ClockTimesAlternate.Days(_dayOffset).IsClockedIn(_comodFiles.GarviDex, App.RosterHelpers.CurrentStaff(iStaff).Code)
                                Else
                                    bClockedIn = _clockTimes.Days(_dayOffset).IsClockedIn(_comodFiles.GarviDex, App.RosterHelpers.CurrentStaff(iStaff).Code)
                                End If
                                If bClockedIn Then
                                    ' At most one prompt is shown: OK leaves the loop, and Cancel
                                    ' runs the static action and closes the form before the notes
                                    ' are loaded.
                                    If MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(624676), MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Cancel Then
                                        RunStaticAction()
                                        Me.Close()
                                        Return
                                    End If
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        End If

        RefreshLabels()
        ' The handler is detached so that filling the notes from code does not call MarkChanged.
        RemoveHandler txtNotes.TextChanged, AddressOf MarkChanged
        ' Notes come from the first filtered department, or from the "" department key when there
        ' is no filter.
        sDepartment = ""
        If msDepartmentFilter.Count > 0 Then
            sDepartment = msDepartmentFilter(0)
        End If
        txtNotes.Text = Replace(mTimesheetAPIv2_0.Days(dteDay).DepartmentInfo(sDepartment).Notes, StringTable.StringTable.GetMessageText(12150), StringTable.StringTable.GetMessageText(4824))
        SetNotesReadonly(False)

        If GetUseAltNotes() Then
            ' With more than one filtered department, each non-empty note is shown as the
            ' department code, a separator text and the note, joined by a line text; this combined
            ' view belongs to no single department, so it is made read-only.
            If msDepartmentFilter.Count > 1 Then
                sNotes = ""
                For iDept = 0 To msDepartmentFilter.Count - 1
                    sDepartment = msDepartmentFilter(iDept)
                    If mTimesheetAPIv2_0.Days(dteDay).DepartmentInfo(sDepartment).Notes <> "" Then
                        If sNotes <> "" Then
                            sNotes &= StringTable.StringTable.GetMessageText(4824)
                        End If
                        sNotes = sNotes & sDepartment & StringTable.StringTable.GetMessageText(25846) & mTimesheetAPIv2_0.Days(dteDay).DepartmentInfo(sDepartment).Notes
                    End If
                Next
                txtNotes.Text = sNotes
                SetNotesReadonly(True)
            End If
        End If

        If Not txtNotes.ReadOnly Then
            ' Only a box that is still editable takes its read-only state from DayIsConfirmed, so
            ' the combined view stays locked even on an unconfirmed day.
            SetNotesReadonly(DayIsConfirmed)
        End If

        modSportal.LoadSiteInfo(modSportal.SiteCodeForSportal(), Nothing)
        _dailyNotes = modSportal.GetSportalDailyNotes(Cloud.Session.modSession.Username, "", RosterDate.Date, RosterDate.Date, True, _comodMain.BusinessHoursIncludeMidnight(_comodFiles.GarviDex))
        ' A Nothing result is replaced by an empty list, so later code can read _dailyNotes
        ' without a null check.
        If _dailyNotes Is Nothing Then
            _dailyNotes = New SortedList(Of Date, SortedList(Of String, String))
        End If
        tmrHidePanel.Enabled = True
    End Sub

    Protected Sub btnLockDay_Click(sender As Object, e As EventArgs)
        ' The caption switches before the confirm runs, so it flips even when ConfirmDay fails or
        ' a capture is in progress.
        If btnLockDay.Text <> "Lock Day" Then
            btnLockDay.Text = "Lock Day"
        Else
            btnLockDay.Text = "UnLock Day"
        End If
        If Not AppSettings.ControlHelpers.CaptureInProgress Then
            Dim times As Timesheet = Nothing
            Dim sendTimes As Timesheet = Nothing
            If ConfirmDay(False, RosterSerialisation.RosterBridge.IsSupported(Cloud.Session.modSession.Username),
                          times,
                          sendTimes) Then
                ' Only a successful confirm clears Cancelled and closes the form.
                Cancelled = False
                Me.Close()
            End If
        End If
    End Sub

#Region "SALES BY DEPARTMENT"

    ''' <remarks>
    ''' only sales from departments that the current user has rights to see are shown
    ''' </remarks>
    Sub LoadSalesbyDepartment()
        Dim ds As clUnSortedList(Of String, Double())

        ' Sales are loaded for BaseDate plus _dayOffset, limited to the filtered departments;
        ' Nothing means there is nothing to update.
        ds = App.RosterHelpers.CurrentSales.LoadSalesForDepartment(_comodFiles.GlobalSettings.POSInterfaceSettings.PosInterfaceType, BaseDate.AddDays(_dayOffset), 0, Me.msDepartmentFilter)

        If ds Is Nothing Then Exit Sub

        ' Subtracting one makes the loop run from 0 to count-1; each column name is treated as a
        ' department code.
        Dim iColumnCount As Integer = Me.grdSales.Columns.GetColumnCount(DataGridViewElementStates.None) - 1
        Dim i As Integer = 0
        While i <= iColumnCount
            Dim sDepCode As String = Me.grdSales.Columns(i).Name

            If ds.ContainsKey(sDepCode) Then
                If Me.msDepartmentFilter.Count = 0 OrElse Me.msDepartmentFilter.Contains(sDepCode) Then
                    ' Only the first value in each department's array is used.
                    Dim dEpos = ds(sDepCode)(0)
                    Dim dPos As Double = 0.0
                    Try
                        dPos = Val(Me.grdSales.Rows(0).Cells(i).Value)
                    Catch ex As Exception
                        REM added because if current user does not have rights to see particular
                        REM DEPARTMENTS, this should avoid an exception thrown ONLY, DOES NOT reset value
                    End Try
                    REM only change column if values differ
                    If Math.Round(dEpos, 4) <> Math.Round(dPos, 4) Then
                        ' Values are compared at four decimals, so 12.34561 against 12.3456 counts
                        ' as equal and is not written; mbChanged is set only when a cell really
                        ' changes.
                        Me.grdSales.Rows(0).Cells(i).Value = Math.Round(dEpos, 4)
                        Me.mbChanged = True
                    End If
                End If
            End If
            i = i + 1
        End While

        Me.grdSales.Refresh()
    End Sub

#End Region
End Class
End Namespace
