' Keeps the end-of-day roster view's rows in step with the form. It adds or removes rows of strips
' and labels as the height changes, recolours them for the current theme, stores the worked-hours
' option and steps through undo/redo saves by reloading timesheet files. SHIFT_SELECTOR_COUNT and
' the five row arrays (_rosterStrips, ClockStrips, HeaderLabels, StatusLabels, DetailLabels) share
' one length, which RebuildStrips keeps equal. Loading a save replaces mTimesheetAPIv2_0 and then
' refreshes the view. The parent form set through SetParentForm is told to update its undo/redo
' state, but only while CaptureInProgress is on.
Imports WelroDex.Cloud.Session


Namespace WelroDex

Partial Public Class frmEndOfDay_API
    Inherits System.Windows.Forms.Form


    ' this is determined by the different roster views each of the setups have!!!!!  (2020/04/27)=(thought you might want to know!)

    Private Sub RebuildStrips(sender As Object, e As EventArgs)


        Dim iShiftsPerDay As Integer
        Dim iOldShiftSelectorCount As Integer
        Dim dtDayDate As DateTime
        Dim sDepartmentFilter As List(Of String)

        ' Rows are rebuilt only while _isRefreshing is True; otherwise the layout is left
        ' untouched.
        If _isRefreshing = False Then
            Exit Sub
        End If

        ' The count is saved before SHIFT_SELECTOR_COUNT is overwritten, so the loops below know
        ' which indexes already existed.
        iOldShiftSelectorCount = SHIFT_SELECTOR_COUNT

        ' During capture the row count comes from the shift container's height; otherwise it comes
        ' from the form's height, with two rows taken off.
        If AppSettings.ControlHelpers.CaptureInProgress = True Then
            iShiftsPerDay = CalculateSalesPeriod(GetControlHeight2(GetShiftControlParent()), False)
        Else
            iShiftsPerDay = CalculateSalesPeriod(GetControlHeight(Me), True) - 2
        End If

        ' A zero or negative row count leaves every row and the scroll bar as they are.
        If iShiftsPerDay > 0 Then

            StripWidth = Me.Width - 220

            ' Shrinking case. With an old count of 10 and a new one of 7, indexes 9, 8 and 7 are
            ' taken off the container. The arrays are then cut to 7 entries.
            If iShiftsPerDay < iOldShiftSelectorCount Then

                SHIFT_SELECTOR_COUNT = iShiftsPerDay

                LayoutScrollBar()

                ' Controls must leave the container before ReDim Preserve drops their array
                ' entries, or they would stay on screen with no array entry pointing to them.
                For iIndex As Integer = iOldShiftSelectorCount - 1 To iShiftsPerDay Step -1
                    GetShiftControlParent().Controls.Remove(HeaderLabels(iIndex))
                    GetShiftControlParent().Controls.Remove(_rosterStrips(iIndex))
                    GetShiftControlParent().Controls.Remove(ClockStrips(iIndex))
                    GetShiftControlParent().Controls.Remove(StatusLabels(iIndex))
                    GetShiftControlParent().Controls.Remove(DetailLabels(iIndex))
                Next

                '##############################################################################################################
                ReDim Preserve _rosterStrips(SHIFT_SELECTOR_COUNT - 1)
                ReDim Preserve ClockStrips(SHIFT_SELECTOR_COUNT - 1)
                ReDim Preserve HeaderLabels(SHIFT_SELECTOR_COUNT - 1)
                ReDim Preserve StatusLabels(SHIFT_SELECTOR_COUNT - 1)
                ReDim Preserve DetailLabels(SHIFT_SELECTOR_COUNT - 1)
                '##############################################################################################################

                UpdateScrollBar()

            ElseIf iShiftsPerDay > iOldShiftSelectorCount Then

                SHIFT_SELECTOR_COUNT = iShiftsPerDay

                LayoutScrollBar()

                '##############################################################################################################
                ReDim Preserve _rosterStrips(SHIFT_SELECTOR_COUNT - 1)
                ReDim Preserve ClockStrips(SHIFT_SELECTOR_COUNT - 1)
                ReDim Preserve HeaderLabels(SHIFT_SELECTOR_COUNT - 1)
                ReDim Preserve StatusLabels(SHIFT_SELECTOR_COUNT - 1)
                ReDim Preserve DetailLabels(SHIFT_SELECTOR_COUNT - 1)
                '##############################################################################################################

                dtDayDate = mtTimesheetStartDate.AddDays(miDayIndexBase14)

                ' The staff code list is built once and shared by every new row.
                sDepartmentFilter = BuildStaffCodeList()

                For iIndex As Integer = iOldShiftSelectorCount To iShiftsPerDay - 1
                    BuildRow(iIndex, dtDayDate)
                    PopulateStrip(iIndex, False, sDepartmentFilter)
                Next

                UpdateScrollBar()

            Else

                LayoutScrollBar()

                UpdateScrollBar()

            End If

        End If


    End Sub

    Private Sub ApplyUserSettings(sender As Object, e As EventArgs) Handles chkOnlyShowWorkedHours.CheckedChanged
        ' The flag is written to the site settings and to the shared user settings, not to the
        ' per-user object. Both user settings objects are then written back.
        _comodSerialise.ReadSiteSettings(Me, True, True, True)
        _comodFiles.SiteSettings.OnlyShowWorkedHours = chkOnlyShowWorkedHours.Checked

        Dim oUserSettings As ObsaTo.Core.UserSettings = Nothing
        Dim oSharedSettings As ObsaTo.Core.UserSettings = Nothing
        UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.Read(Me, Username, oUserSettings, oSharedSettings, True, True)
        oSharedSettings.Time.OnlyShowWorkedHours = chkOnlyShowWorkedHours.Checked
        UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.Write(Me, Username, oUserSettings, oSharedSettings, True)

        ' The refresh flag is the opposite of whether RosterBridge supports this user.
        RefreshMe(Not RosterSerialisation.RosterBridge.IsSupported(Username))
    End Sub

    ''' <summary>
    ''' Empty here, so nothing is calculated unless a derived form overrides it.
    ''' </summary>
    Protected Overridable Sub CalcWageSalesPcnt()
    End Sub

    Private Function GetUnconfirmedDepartments() As List(Of String)

        Dim RetVal As New List(Of String)

        ' When end of day is not done by department, the result is always an empty list.
        If _comodFiles.GarviDex.EndOfDayByDepartment = True Then
            Dim sStaffCode As String = ""

            ' The filter is walked from its end, so departments come back in reverse filter order.
            For iSelectedDepartmentIndex As Integer = msDepartmentFilter.Count - 1 To 0 Step -1

                ' sStaffCode is not cleared between passes, but a department missing from
                ' DepartmentInfo is added by the first test anyway. A leftover value therefore
                ' never decides a result.
                If mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(miDayIndexBase14)).DepartmentInfo.ContainsKey(msDepartmentFilter(iSelectedDepartmentIndex)) Then sStaffCode = mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(miDayIndexBase14)).DepartmentInfo(msDepartmentFilter(iSelectedDepartmentIndex)).Bookmark.StaffCode

                ' A department is unconfirmed if the day has no entry for it, if the entry is not
                ' confirmed, or if its bookmark staff code is blank or "UNALLOCATED".
                If Not mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(miDayIndexBase14)).DepartmentInfo.ContainsKey(msDepartmentFilter(iSelectedDepartmentIndex)) Then
                    RetVal.Add(msDepartmentFilter(iSelectedDepartmentIndex))
                ElseIf mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(miDayIndexBase14)).DepartmentInfo(msDepartmentFilter(iSelectedDepartmentIndex)).IsConfirmed = False Then
                    RetVal.Add(msDepartmentFilter(iSelectedDepartmentIndex))
                ElseIf sStaffCode = "" Or sStaffCode = "UNALLOCATED" Then
                    RetVal.Add(msDepartmentFilter(iSelectedDepartmentIndex))
                End If

            Next

        Else
            'RETURN AN EMPTY LIST???
            Return RetVal

        End If

        Return RetVal

    End Function

    Public Sub UpdateBrandTheme()

        GetShiftControlParent().BackColor = NewLook.Colours.modNewLookColours.REBRAND_BG

        CType(ReadTimeStripParent(Me), Control).BackColor = NewLook.Colours.modNewLookColours.REBRAND_BG

        ' The two container backgrounds are set even when no rows exist yet.
        If HeaderLabels Is Nothing Then
            Exit Sub
        End If

        For ROW_INDEX As Integer = 0 To HeaderLabels.Count - 1

            Dim bIsOddRowIndex As Boolean = ROW_INDEX Mod 2 = 1

            ' Rows past the last visible line (miTopVisibleLine plus the row index reaching
            ' _visibleLineCount) keep their colours.
            If miTopVisibleLine + ROW_INDEX >= _visibleLineCount Then
                'IF WE GET AN EMPTY ROSTER CELL SPACE DUE TO NO STAFF ON THIS DAY, THEN SKIP THE NEXT LINE!!!!
                Continue For
            End If

            ' Also guards against HeaderLabels being longer than _rosterStrips, and against rows
            ' not yet built.
            If ROW_INDEX >= _rosterStrips.Count Then Continue For

            If _rosterStrips(ROW_INDEX) Is Nothing Then Continue For

            _rosterStrips(ROW_INDEX).BackColor = NewLook.Colours.modNewLookColours.REBRAND_BG

            ClockStrips(ROW_INDEX).BackColor = NewLook.Colours.modNewLookColours.REBRAND_BG

            If _comodMain.UseRebrandDarkMode() = True Then
                HeaderLabels(ROW_INDEX).ForeColor = GetWhiteColor()
            Else
                HeaderLabels(ROW_INDEX).ForeColor = GetControlTextColor()
            End If

            StatusLabels(ROW_INDEX).ForeColor = If(_comodMain.UseRebrandDarkMode() = True, GetWhiteColor(), SystemColors.ControlText)

            DetailLabels(ROW_INDEX).ForeColor = If(_comodMain.UseRebrandDarkMode() = True, GetWhiteColor(), GetControlTextColor())

            Dim oColor As Color = If(_comodMain.UseRebrandDarkMode() = True, NewLook.Colours.modNewLookColours.ALT_ROW, Color.FromArgb(_comodFiles.Colours.Standard.NewLookAltBackColor))

            ' Only odd rows (1, 3, 5…) get the alternate header background, which gives the
            ' banding.
            HeaderLabels(ROW_INDEX).BackColor = If(bIsOddRowIndex = True, oColor, NewLook.Colours.modNewLookColours.REBRAND_BG)

        Next ROW_INDEX

    End Sub

    Private Sub RefreshTimesheetData()

        ' A snapshot is saved only while capture is in progress.
        If AppSettings.ControlHelpers.CaptureInProgress = False Then

            Exit Sub
        End If

        Call _comodMain.SaveSnapshotTimesheet(CType(GetParentForm(Me), Form), mtTimesheetStartDate, Nothing, _secondaryTimesheet, mTimesheetAPIv2_0)

    End Sub

    Private Sub OnDataRefreshRequested(sender As Object, e As Object)

        ' The snapshot is saved before the parent is told, so its undo/redo state can count the
        ' new save.
        RefreshTimesheetData()

        NotifyParentForm()

    End Sub

    Public Sub Undo()

        ' The undo history supplies the file name; loading it is left to LoadTimesheetFile, as in
        ' Redo.
        Dim sFilename As String = rstUndoRedo.PrevSaveFile()
        '7.0.2.-2 (2022/01/0)

        LoadTimesheetFile(sFilename)

    End Sub

    Public Sub Redo()

        Dim sFilename As String = rstUndoRedo.NextSaveFile()
        '7.0.2.-2 (2022/01/0)

        LoadTimesheetFile(sFilename)

    End Sub

    Private Sub LoadTimesheetFile(sFilename As String)

        ' The parent is told before the file check, so its undo/redo state updates even when the
        ' file is missing.
        NotifyParentForm()

        ' A missing save file leaves the current timesheet and view unchanged.
        If My.Computer.FileSystem.FileExists(GetRosterPath(_comodFiles.Paths, GetSessionHost(), Username) & GetObjectByIndex(626416) & sFilename) = True Then

            ' A new Timesheet spanning the current start and end dates is passed along with the
            ' read.
            mTimesheetAPIv2_0 = _comodMain.ReadAPIObject(Of ObsaTo.Core.Timesheet)(False, GetParentForm(Me), GetRosterPath(_comodFiles.Paths, GetSessionHost(), Username) & "\Timesheet", sFilename, New ObsaTo.Core.Timesheet(mtTimesheetStartDate, mtTimesheetEndDate), True, False, False, True, True)

            ' The selected staff index is updated before RefreshMe, so the redraw matches the
            ' loaded timesheet.
            UpdateSelectedStaffIndex()

            RefreshMe(True)

        End If

    End Sub

    Public Sub SetParentForm(ParentForm As _comodMain.iSubmitTimesheetForm)

        'AN ASSOCIATION BETWEEN THE PARENT AND THIS CHILD FORM!!
        _parentForm = ParentForm

    End Sub

    Private Sub NotifyParentForm()

        ' Both conditions are needed: outside capture, or with no parent set, nothing is notified.
        If AppSettings.ControlHelpers.CaptureInProgress = True Then
            If _parentForm IsNot Nothing Then
                Call _parentForm.SetUndoRedoState()
            End If
        End If

    End Sub

    Private Function AreNotesByDepartment() As Boolean

        Return _comodFiles.SiteSettings.TSNotesByDept

    End Function

    Public Overridable Sub SetNotesReadonly(ReadOnlyNote As Boolean)
        SetReadOnly2(GetNotesTextBox(Me), ReadOnlyNote)
    End Sub

End Class

End Namespace
