' Part of the end-of-day timesheet form: it sizes the grid of shift rows to the form's height and
' keeps five parallel per-row control arrays matched to SHIFT_SELECTOR_COUNT. These arrays hold
' the roster strips, clock strips, and clock, hours and confirmed labels. RefreshDayView asks
' CalculateShiftSelectorCount for a row count, then adds or removes rows and calls LayoutScrollBar
' and Slide. UpdateBrandTheme recolours the visible rows for the rebrand theme. The
' only-worked-hours checkbox is saved to both site and per-user settings before the view reloads.
' GetEndofDayFilteredDepts picks the filtered departments that are still open for the selected
' day.
Namespace WelroDex
Partial Public Class frmEndOfDay_API_Faster
    Inherits System.Windows.Forms.Form

    Private Sub RefreshDayView(ByVal sender As Object, ByVal e As EventArgs)
        If Not _isInitialised Then Exit Sub

        ' The old count comes from SHIFT_SELECTOR_COUNT, which this method keeps equal to the
        ' length of every row array.
        Dim liOldCount As Integer = SHIFT_SELECTOR_COUNT
        Dim liLines As Integer
        If Global.AppSettings.ControlHelpers.CaptureInProgress Then
            ' During capture the count fits the shift parent's height and a partly shown row still
            ' counts; otherwise the form's own height is used with toNext set, and two more rows
            ' are dropped.
            liLines = CalculateShiftSelectorCount(GetControlHeight(GetShiftControlParent()), False)
        Else
            liLines = CalculateShiftSelectorCount(GetControlHeight2(Me), True) - 2
        End If

        Dim liNewCount As Integer = liLines
        ' A zero or negative count leaves the current rows untouched.
        If liNewCount <= 0 Then Exit Sub

        liNewCount = liLines
        ' Columns take the form's width less 220 pixels.
        ColumnWidth = GetControlWidth(Me) - 220

        If liNewCount < liOldCount Then
            ' In both branches SHIFT_SELECTOR_COUNT is set first, before LayoutScrollBar and the
            ' ReDim calls that size the arrays from it.
            SHIFT_SELECTOR_COUNT = liNewCount
            LayoutScrollBar()

            ' Surplus rows are detached from the parent from the highest index down while they are
            ' still in the arrays; the ReDim calls then drop them. For example, going from 20 rows
            ' to 17 removes rows 19, 18 and 17.
            For Index As Integer = liOldCount - 1 To liNewCount Step -1
                GetShiftControlParent().Controls.Remove(ClockLabels(Index))
                GetShiftControlParent().Controls.Remove(_rosterStrips(Index))
                GetShiftControlParent().Controls.Remove(ClockStrips(Index))
                GetShiftControlParent().Controls.Remove(HoursLabels(Index))
                GetShiftControlParent().Controls.Remove(ConfirmedLabels(Index))
            Next

            ReDim Preserve _rosterStrips(SHIFT_SELECTOR_COUNT - 1)
            ReDim Preserve ClockStrips(SHIFT_SELECTOR_COUNT - 1)
            ReDim Preserve ClockLabels(SHIFT_SELECTOR_COUNT - 1)
            ReDim Preserve HoursLabels(SHIFT_SELECTOR_COUNT - 1)
            ReDim Preserve ConfirmedLabels(SHIFT_SELECTOR_COUNT - 1)
            Slide()
        ElseIf liNewCount > liOldCount Then
            SHIFT_SELECTOR_COUNT = liNewCount
            LayoutScrollBar()

            ' ReDim Preserve keeps the existing rows; the new slots start as Nothing until the
            ' loop below builds them.
            ReDim Preserve _rosterStrips(SHIFT_SELECTOR_COUNT - 1)
            ReDim Preserve ClockStrips(SHIFT_SELECTOR_COUNT - 1)
            ReDim Preserve ClockLabels(SHIFT_SELECTOR_COUNT - 1)
            ReDim Preserve HoursLabels(SHIFT_SELECTOR_COUNT - 1)
            ReDim Preserve ConfirmedLabels(SHIFT_SELECTOR_COUNT - 1)

            ' The selected day is the timesheet start date plus miDayIndexBase14; the staff list
            ' is built once and shared by every new row.
            Dim ltDate As DateTime = mtTimesheetStartDate.AddDays(miDayIndexBase14)
            Dim lsStaff As List(Of String) = BuildStaffList()

            For Index As Integer = liOldCount To liNewCount - 1
                BuildRosterStrips(Index, ltDate)
                RefreshStaffRow(Index, False, lsStaff)
            Next

            Slide()
        Else
            ' With an unchanged count only LayoutScrollBar and Slide run again.
            LayoutScrollBar()
            Slide()
        End If
    End Sub

    Private Sub LoadAndSaveViewSettings(ByVal sender As Object, ByVal e As EventArgs)
        ' Site settings are read first, so the checkbox value set next replaces the stored one.
        _comodSerialise.ReadSiteSettings(Me, True, True, True)
        _comodFiles.SiteSettings.OnlyShowWorkedHours = chkOnlyShowWorkedHours.Checked

        Dim loGlobalSettings As ObsaTo.Core.UserSettings = Nothing
        Dim loFormSettings As ObsaTo.Core.UserSettings = Nothing

        ' Read fills both user settings objects, which start as Nothing; only the form-level flag
        ' is changed, and both objects are written back for the session user.
        UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.Read(Me, Cloud.Session.modSession.Username, loGlobalSettings, loFormSettings, True, True)
        loFormSettings.Time.OnlyShowWorkedHours = chkOnlyShowWorkedHours.Checked
        UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.Write(Me, Cloud.Session.modSession.Username, loGlobalSettings, loFormSettings, True)

        RefreshMe(False)
    End Sub

    Protected Overridable Sub CalcWageSalesPcnt()

    End Sub

    Private Function GetEndofDayFilteredDepts() As List(Of String)

        ' When EndOfDayByDepartment is off, the list comes back empty.
        Dim lsReturn As New List(Of String)

        If GarviDex.EndOfDayByDepartment = True Then
            ' The filter is walked from its last entry, so results come out in reverse filter
            ' order. A department is returned when the day has no entry for it, its entry is
            ' unconfirmed, or it was confirmed with an empty staff code or "roster". For example,
            ' filter {Bar, Kitchen} with only Kitchen confirmed by a staff member returns {Bar}.
            For Index As Integer = msDepartmentFilter.Count - 1 To 0 Step -1
                If mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(miDayIndexBase14)).DepartmentInfo.ContainsKey(msDepartmentFilter(Index)) = False Then
                    lsReturn.Add(msDepartmentFilter(Index))
                ElseIf mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(miDayIndexBase14)).DepartmentInfo(msDepartmentFilter(Index)).IsConfirmed = False Then
                    lsReturn.Add(msDepartmentFilter(Index))
                Else
                    Dim lsUserName = mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(miDayIndexBase14)).DepartmentInfo(msDepartmentFilter(Index)).Bookmark.StaffCode

                    If lsUserName = "" OrElse lsUserName = "roster" Then
                        lsReturn.Add(msDepartmentFilter(Index)) '// Loaded from roster; so take out. If it is loaded from an actual person then we include it.
                    End If
                End If
            Next
        Else
            Return lsReturn
        End If

        Return lsReturn
    End Function

    Public Sub UpdateBrandTheme()
        AssignBackColor(GetShiftParentControl(Me), NewLook.Colours.modNewLookColours.REBRAND_BG)
        AssignBackColor(GetTimeStripParent2(Me), NewLook.Colours.modNewLookColours.REBRAND_BG)

        If ClockLabels Is Nothing Then Exit Sub

        ' A row is recoloured only when its position miTopVisibleLine + Index is below
        ' VisibleLineCount and its roster strip exists; all other rows keep their previous
        ' colours.
        Dim intLastControlIndex As Integer = ClockLabels.Count - 1

        For Index As Integer = 0 To intLastControlIndex
            Dim bAlternateShade As Boolean
            ' Odd rows (1, 3, 5 and so on) get the alternate shade on their clock label.
            bAlternateShade = Index Mod 2 = 1

            If miTopVisibleLine + Index < VisibleLineCount Then
                If Index < _rosterStrips.Count Then
                    If _rosterStrips(Index) IsNot Nothing Then
                        _rosterStrips(Index).BackColor = GetRebrandBackground()
                        ClockStrips(Index).BackColor = NewLook.Colours.modNewLookColours.REBRAND_BG
                        ClockLabels(Index).ForeColor = If(UseRebrandDarkMode, GetWhiteColor(), GetControlTextColor())
                        HoursLabels(Index).ForeColor = If(IsRebrandDarkMode(), Color.White, GetControlTextColor())
                        ConfirmedLabels(Index).ForeColor = If(UseRebrandDarkMode, GetWhiteColor(), GetControlTextColor())

                        ' In dark mode the shade comes from GetAltRowColour; in light mode it is
                        ' built from the stored NewLookAltBackColor ARGB value.
                        Dim llBgColor As Color = If(UseRebrandDarkMode, GetAltRowColour(), Color.FromArgb(_comodFiles.Colours.Standard.NewLookAltBackColor))
                        ClockLabels(Index).BackColor = If(bAlternateShade, llBgColor, GetRebrandBackground())
                    End If
                End If
            End If
        Next
    End Sub

    Private Function GetUseAltNotes() As Boolean
        '// Option whether to show separate Notes by Department in Timesheet
        Dim lbUseAltNoteMode As Boolean
        lbUseAltNoteMode = _comodFiles.SiteSettings.TSNotesByDept
        GetUseAltNotes = lbUseAltNoteMode
    End Function

    Public Overridable Sub SetNotesReadonly(ByVal ReadOnlyNote As Boolean)
        txtNotes.ReadOnly = ReadOnlyNote
    End Sub

    ''' <summary>
    ''' How many shift rows fit in the given height. During capture rows are RowSpacing + 22 +
    ''' SubRowOffset pixels apart below TopOffset, and a part row counts as a row unless toNext is
    ''' set. Otherwise 151 pixels are kept for the headings and totals, toNext takes one row off,
    ''' a negative result falls back to 9, and one more row is given up when the sales grid is
    ''' shown.
    ''' </summary>
    Private Function CalculateShiftSelectorCount(ByVal height As Integer, Optional ByVal toNext As Boolean = False) As Integer
        ' Rows are spaced by RowSpacing, a 22-pixel row and SubRowOffset.
        Dim rowPitch As Integer = RowSpacing + 22 + SubRowOffset
        Dim lines As Integer
        If AppSettings.ControlHelpers.CaptureInProgress Then
            If toNext Then Return CInt(Math.Floor((height - TopOffset) / rowPitch))
            ' For example, TopOffset 10, pitch 24 and height 500 give 490/24 = 20.4, which yields
            ' 20 with toNext and 21 without.
            If (height - TopOffset) Mod rowPitch > 0 Then Return CInt(Math.Floor((height - TopOffset) / rowPitch) + 1)
            Return CInt((height - TopOffset) / rowPitch)
        End If
        ' CInt rounds to the nearest whole number rather than down. For example, height 600,
        ' TopOffset 10 and pitch 24 give 439/24 = 18.3, then 17.3 with toNext, so 17.
        lines = CInt((height - 151 - TopOffset) / rowPitch - If(toNext, 1, 0))
        If lines < 0 Then lines = 9
        If _comodFiles.SiteSettings.ShowSales Then Return lines - 1
        ' Only one row is given up even when both sales conditions hold, because each check
        ' returns at once.
        If _comodFiles.GarviDex.UseCostCentres AndAlso _comodFiles.GarviDex.ForceSalesByCostCentre Then Return lines - 1
        Return lines
    End Function

    ''' <summary>
    ''' Adds a bold column heading to the headings panel. Anchored headings take one 22-pixel row
    ''' and follow the right edge; the others span both rows at 44 pixels.
    ''' </summary>
    Private Sub AddHeaderLabel(ByVal sText As String, ByVal LabelAlignment As ContentAlignment, ByVal nLeft As Integer, ByVal nWidth As Integer, ByVal bAnchor As Boolean)
        Dim lbl As New Label
        lbl.Parent = pnlHeadings
        lbl.Text = sText
        lbl.TextAlign = LabelAlignment
        ' The bold font is built from the label's inherited font, so only the style changes.
        lbl.Font = New Font(lbl.Font, FontStyle.Bold)
        If bAnchor Then
            lbl.SetBounds(nLeft, 0, nWidth, 22)
        Else
            lbl.SetBounds(nLeft, 0, nWidth, 44)
        End If
        ' Every heading, whatever bAnchor is, stays pinned to the top and right edges of
        ' pnlHeadings.
        lbl.Anchor = AnchorStyles.Right Or AnchorStyles.Top
    End Sub

End Class
End Namespace
