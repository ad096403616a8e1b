' Keeps the roster control's rows of per-shift controls in step with its size, rebuilds the time
' strip, records staff order after tab drags, and expands or collapses the staff-count panel. On
' resize, the number of rows that fit is compared with SHIFT_SELECTOR_COUNT. Surplus rows are
' removed and disposed before the seven parallel arrays shrink, and the arrays grow before new
' rows are created. btnExpandStaffStrip_Click and btnLostFocus share the SplitterMaximized flag
' and both end by calling UpdateStaffPerHour; resize calls btnLostFocus so the panel ends up
' collapsed against the rebuilt strip.
Imports WelroDex.frmStaffSelect_API
Imports WelroDex._comodFiles

Namespace WelroDex
Partial Friend Class uctRosterAPIv2_0
    Inherits UserControl

    Implements iParent
    Implements RosterForms.RosterForm.ILeaveView
    Implements RosterDayPicker.DayPickerForm.IDayCopyTarget
    Implements ReportLibrary.DayRosterForm.IRosterCopier


#Region "Reposition Controls"


#Region "Resize"
    Private Sub uctRoster_Resize(sender As System.Object, e As System.EventArgs)
        ' Until initialisation finishes, the scrollbar exists and the height is positive, the row
        ' arrays and parent may not be ready, so nothing is laid out.
        If Not mbInitialised Then Exit Sub
        If vscRoster Is Nothing Then Exit Sub
        If Me.Height <= 0 Then Exit Sub

        Dim iFromIndex As Integer
        Dim iToIndex As Integer

        Dim iMaxVisibleShifts As Integer

        Dim bH1H2 As Boolean

        Dim iTotalsLeft As Integer

        Dim bh As clGarviDexSettings.clBusHours

        Dim iShiftIndex As Integer

        ' During capture, a height of 984 or more picks the large selector height. If that
        ' changes, ExtSetupTabAndRosterStrips rebuilds the layout and this pass returns without
        ' touching rows.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            Dim iOldSelectorHeight As Integer = SHIFT_SELECTOR_HEIGHT
            SHIFT_SELECTOR_HEIGHT = If(Me.Height >= 984, NEW_LOOK_LARGE_SHIFT_SELECTOR_HEIGHT, NEW_LOOK_SMALL_SHIFT_SELECTOR_HEIGHT)
            If SHIFT_SELECTOR_HEIGHT <> iOldSelectorHeight Then
                ExtSetupTabAndRosterStrips()
                Exit Sub
            End If
        End If

        ' iFromIndex is the current row count and iToIndex becomes the target count.
        iFromIndex = SHIFT_SELECTOR_COUNT

        iMaxVisibleShifts = GetMaxVisibleShiftSelectorCount(If(AppSettings.ControlHelpers.CaptureInProgress, GetShiftControlParent().Height, Me.Height), False)
        iToIndex = iMaxVisibleShifts

        If iToIndex > 0 Then
            If mbRosterByEmployee Then
                ' By employee there is one row per day, 14 for a fortnightly roster and 7
                ' otherwise, capped at what fits; for example fortnightly with 10 fitting gives
                ' 10.
                iToIndex = CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 14, 7))
                If iToIndex > iMaxVisibleShifts Then iToIndex = iMaxVisibleShifts
            Else
                iToIndex = iMaxVisibleShifts
            End If

            ' update width accordingly
            If AppSettings.ControlHelpers.CaptureInProgress Then
                SHIFT_SELECTOR_WIDTH = GetShiftControlParent().Width - SHIFT_SELECTOR_WIDTH_OFFSET
            Else
                SHIFT_SELECTOR_WIDTH = Me.Width - SHIFT_SELECTOR_WIDTH_OFFSET
            End If

            ' Shrinking from 12 to 9 disposes indices 11, 10 and 9 first, then ReDim keeps 0 to 8,
            ' so no trimmed control is left on the parent. The ?. calls skip empty slots.
            If iToIndex < iFromIndex Then
                MAX_SHIFT_SELECTOR_COUNT = iMaxVisibleShifts

                'reset the total available
                SHIFT_SELECTOR_COUNT = iToIndex

                RepositionScrollbar()

                'dispose of unused columns
                For iShiftIndex = iFromIndex - 1 To iToIndex Step -1
                    GetShiftControlParent().Controls.Remove(mbtnQualifications(iShiftIndex))
                    GetShiftControlParent().Controls.Remove(mbtnStaff(iShiftIndex))
                    GetShiftControlParent().Controls.Remove(mroShift(iShiftIndex))
                    GetShiftControlParent().Controls.Remove(mlblDate(iShiftIndex))
                    GetShiftControlParent().Controls.Remove(mlblShiftHours(iShiftIndex))
                    GetShiftControlParent().Controls.Remove(mlblShiftCost(iShiftIndex))
                    mbtnQualifications(iShiftIndex)?.Dispose()
                    mbtnStaff(iShiftIndex)?.Dispose()
                    mroShift(iShiftIndex)?.Dispose()
                    mlblDate(iShiftIndex)?.Dispose()
                    mlblShiftHours(iShiftIndex)?.Dispose()
                    mlblShiftCost(iShiftIndex)?.Dispose()
                Next

                ' SelectedQualifications holds no controls but is trimmed with the rest so all
                ' arrays keep the same length.
                ReDim Preserve mbtnStaff(SHIFT_SELECTOR_COUNT - 1)
                ReDim Preserve mbtnQualifications(SHIFT_SELECTOR_COUNT - 1)
                ReDim Preserve SelectedQualifications(SHIFT_SELECTOR_COUNT - 1)
                ReDim Preserve mroShift(SHIFT_SELECTOR_COUNT - 1)
                ReDim Preserve mlblDate(SHIFT_SELECTOR_COUNT - 1)
                ReDim Preserve mlblShiftHours(SHIFT_SELECTOR_COUNT - 1)
                ReDim Preserve mlblShiftCost(SHIFT_SELECTOR_COUNT - 1)

                RecalcScrollMax()

            ElseIf iToIndex > iFromIndex Then
                MAX_SHIFT_SELECTOR_COUNT = iMaxVisibleShifts

                'reset the total available
                SHIFT_SELECTOR_COUNT = iToIndex

                RepositionScrollbar()

                ' The arrays are enlarged before the loop so CreateRosterRow can fill the new
                ' slots.
                ReDim Preserve mbtnStaff(SHIFT_SELECTOR_COUNT - 1)
                ReDim Preserve mbtnQualifications(SHIFT_SELECTOR_COUNT - 1)
                ReDim Preserve SelectedQualifications(SHIFT_SELECTOR_COUNT - 1)
                ReDim Preserve mroShift(SHIFT_SELECTOR_COUNT - 1)
                ReDim Preserve mlblDate(SHIFT_SELECTOR_COUNT - 1)
                ReDim Preserve mlblShiftHours(SHIFT_SELECTOR_COUNT - 1)
                ReDim Preserve mlblShiftCost(SHIFT_SELECTOR_COUNT - 1)

                For iShiftIndex = iFromIndex To iToIndex - 1
                    iTotalsLeft = SHIFT_SELECTORS_LEFT + SHIFT_SELECTOR_WIDTH + TOTALS_OFFSET

                    ' The public holiday flag is only looked up when RosterType is 0; otherwise
                    ' new rows are built as non-holiday.
                    bH1H2 = False
                    If CInt(App.RosterHelpers.RosterType) = 0 Then
                        bH1H2 = IsPubHol(App.RosterHelpers.RosterDate, _comodFiles.PubHols, _comodFiles.LocHols, True)
                    End If

                    CreateRosterRow(iShiftIndex, bH1H2, iTotalsLeft, True)
                    RefreshShiftControlFromRoster(iShiftIndex, False, New List(Of String))
                Next

                ' Daily hours are recalculated once, after every new row is loaded.
                UpdateDailyHours()

                RecalcScrollMax()

            Else
                ' With the count unchanged, the width may still differ, so only the scrollbar and
                ' scroll range are refreshed.
                RepositionScrollbar()
                RecalcScrollMax()
            End If
        End If

        ' The by-employee view gets no time strip, so it stops here.
        If mbRosterByEmployee Then Exit Sub

        mtiTimes = Nothing
        ' Only the first TimeStrip found is removed; Exit For also stops enumerating the
        ' collection just changed.
        For Each oControl As Object In GetShiftControlParent().Controls
            If TypeOf oControl Is TimeStrip Then
                GetShiftControlParent().Controls.Remove(DirectCast(oControl, Control))
                DirectCast(oControl, Control).Dispose()
                Exit For
            End If
        Next

        bh = _comodFiles.GarviDex.BusinessHours

        ' The new strip matches the selector width and takes its span and block length from the
        ' business hours.
        mtiTimes = New TimeStrip(TIME_STRIP_OVERHANG, SHIFT_SELECTOR_WIDTH, TIME_STRIP_HEIGHT, bh.Span, bh.BlockLength, New List(Of clPeriod))

        mtiTimes.Anchor = (AnchorStyles.Top Or AnchorStyles.Left) Or AnchorStyles.Right

        bh = Nothing

        ' Only the location is set: under the staff strip during capture, otherwise directly above
        ' the first row.
        mtiTimes.SetBounds(SHIFT_SELECTORS_LEFT - TIME_STRIP_OVERHANG, If(AppSettings.ControlHelpers.CaptureInProgress, STAFF_STRIP_HEIGHT, FIRST_SHIFT_SELECTOR_TOP - TIME_STRIP_HEIGHT), 0, 0, BoundsSpecified.Location)

        mtiTimes.Parent = GetShiftControlParent()

        btnLostFocus()

        UpdateStaffPerHour()

    End Sub
#End Region
#End Region


#Region "HolsDisplay"



    Private Sub tbcRoster_TabDragDropped(DragIndex As Integer, DropIndex As Integer)

        ' Staff order is rebuilt from tab names, skipping the last tab, taking the part after the
        ' first underscore as the staff code; a name without an underscore would throw.
        If mbRosterByEmployee Then
            Dim sTmpConsultantArray As New List(Of String)
            Dim iIconIndex As Integer

            Dim iMaxIndex As Integer
            iMaxIndex = tbcRoster.TabPages.Count - 2

            For iIconIndex = 0 To iMaxIndex

                sTmpConsultantArray.Add(tbcRoster.TabPages.Item(iIconIndex).Name.Split("_"c)(1))

            Next

            ' A clone is stored so later edits to the local list do not reach the roster.
            mRoster.StaffCodeOrder = Clone(Of List(Of String))(sTmpConsultantArray)

            RaiseEvent Changed()
        End If

    End Sub


#End Region

#Region "HistorySnapshotTracking"


    ''' <summary>
    ''' Each backup request from a roster strip saves one snapshot.
    ''' </summary>
    Private Sub RosterStrip_BackupRoster(ByVal sender As Object, ByVal e As Object)
        SaveSnapshotRoster()

    End Sub


#End Region

#Region "UTILITY SUBS"

    Private Sub grpDay_Click(sender As System.Object, e As System.EventArgs)
        btnLostFocus()
    End Sub

#End Region


    Private Sub btnExpandStaffStrip_Click(sender As System.Object, e As System.EventArgs)
        ' A click while expanded collapses the panel; otherwise it expands.
        If SplitterMaximized Then

            btnLostFocus()
        Else
            pnlStaffCount.AutoScroll = True

            ' The button text is switched to the expanded-state glyph.
            btnExpandStaffStrip.Text = convertUnicodeToString("&#9660;")

            If AppSettings.ControlHelpers.CaptureInProgress Then
                pnlStaffCount.Top = TIME_STRIP_HEIGHT
                mtiTimes.Top = 0
            Else
                pnlStaffCount.Top = 25
                mtiTimes.Top = 10
            End If

            pnlStaffCount.Height = setPnlHeight()

            ' If the computed height reaches the parent's height, it is cut to 80 pixels less than
            ' the parent.
            If pnlStaffCount.Height >= pnlStaffCount.Parent.Height Then
                pnlStaffCount.Height = pnlStaffCount.Parent.Height - 80
            End If

            SplitterMaximized = True

            UpdateStaffPerHour()
        End If
    End Sub


    Private Sub btnLostFocus()

        ' Returning when already collapsed lets resize and clicks call this freely.
        If Not SplitterMaximized Then Exit Sub

        pnlStaffCount.AutoScroll = False

        btnExpandStaffStrip.Text = convertUnicodeToString("&#9650;")

        If AppSettings.ControlHelpers.CaptureInProgress Then
            pnlStaffCount.Top = 0
            mtiTimes.Top = STAFF_STRIP_HEIGHT
        Else
            pnlStaffCount.Top = 10
            mtiTimes.Top = 28
        End If

        ' Collapsing always restores the fixed strip height and the matching time strip position.
        pnlStaffCount.Height = STAFF_STRIP_HEIGHT
        SplitterMaximized = False
        UpdateStaffPerHour()

    End Sub


End Class
End Namespace
