' Builds the controls for one row of the end-of-day grid: a roster strip for shifts, a clock strip
' for clock times laid just above it, a name label on the left, and hours and confirmed labels on
' the right. All five are placed by the row index and attached to the same parent, and the roster
' strip's events are wired to the form's handlers. Whether a capture is in progress sets the row
' height, how the clock strip behaves and which mouse handlers it gets.
Imports System.Xml.Serialization
Imports ObsaTo
Imports ObsaTo.Functions

Namespace WelroDex
Partial Public Class frmEndOfDay_API_Faster
    Inherits Form

#Region "Attributes"

#End Region

#Region "Methods"

    Private Sub BuildRosterStrips(ByVal i As Integer, ByVal DefaultDate As Date)

        ' Odd rows (i = 1, 3, 5…) are alternate rows. The flag goes to both strips and, in rebrand
        ' mode, picks the clock label's background.
        Dim blnAlt As Boolean = (i Mod 2 = 1)

        Dim BusinessHours As clGarviDexSettings.clBusHours = GarviDex.BusinessHours

        ' The roster strip holds Shift items and gets role and department names and colours. The
        ' two address-of callbacks let it read and store the last insert-into-shift minutes.
        _rosterStrips(i) = New RosterStripAPIv2_0(blnAlt, GetType(ObsaTo.Core.Timesheet.Shift), DefaultDate, BusinessHours.Span, 6, BusinessHours.BlockLength, LocOpts.MinShiftMinutes, 0, AllRoleNamesAPIv2_0(False, _payGroup, True, _dayOffset, False), AllRoleTextColoursAPIv2_0(False, _payGroup, True, _dayOffset, False), AllRoleFillColoursAPIv2_0(False, _payGroup, True, _dayOffset, False), modRolesDepts.AllDeptNames(), modRolesDepts.AllDeptTextColours(), modRolesDepts.AllDeptFillColours(), Messages.AllShiftTypes, 60, Color.FromArgb(Colours.Standard.StandardShiftTextColour), Color.FromArgb(Colours.Standard.StandardShiftFillColour), Color.FromArgb(Colours.Standard.ErrorShiftTextColour), Color.FromArgb(Colours.Standard.ErrorShiftFillColour), False, False, False, False, AddressOf GetLastInsertIntoShiftMinutes, AddressOf SaveLastInsertIntoShiftMinutes, False, "", GarviDex.EndOfDayByDepartment, False, True)
        ' The clock strip holds ClockTime items and passes Nothing for the department lists and
        ' callbacks. It uses the same colour pair for normal and error items.
        ClockStrips(i) = New RosterStripAPIv2_0(blnAlt, GetType(ObsaTo.Core.ClockTimes.ClockTime), DefaultDate, BusinessHours.Span, 6, BusinessHours.BlockLength, LocOpts.MinShiftMinutes, 0, AllRoleNamesAPIv2_0(False, _payGroup, True, _dayOffset, False), AllRoleTextColoursAPIv2_0(False, _payGroup, True, _dayOffset, False), AllRoleFillColoursAPIv2_0(False, _payGroup, True, _dayOffset, False), Nothing, Nothing, Nothing, Messages.AllShiftTypes, 60, ShiftTextColour, ShiftFillColour, ShiftTextColour, ShiftFillColour, False, False, False, False, Nothing, Nothing, False, "", False, False, True)

        ' During capture the clock strip stays enabled in read-only split mode and shows clock
        ' times flipped or normal. Otherwise it is disabled outright.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            ClockStrips(i).SetReadOnlySplit(True, "")
            ClockStrips(i).ShowMobileClockInfo = False
            If UseFlippedClock Then
                ClockStrips(i).ClockTimeDisplay = RosterStripAPIv2_0.enmClockTimeDisplay.FLIPPED
            Else
                ClockStrips(i).ClockTimeDisplay = RosterStripAPIv2_0.enmClockTimeDisplay.NORMAL
            End If
        Else
            ClockStrips(i).Enabled = False
        End If
        ClockStrips(i).ForceSmallFont = True

        BusinessHours = Nothing

        Dim intTop As Integer
        ' Capture rows are 22 + SubRowOffset + RowSpacing high and others 36 + RowSpacing. For
        ' example, with TopOffset 10 and RowSpacing 4, row 2 outside capture starts at 10 + 2 × 40
        ' + 4 − 1 = 93.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            intTop = TopOffset + i * (22 + SubRowOffset + RowSpacing)
        Else
            intTop = TopOffset + i * (36 + RowSpacing) + RowSpacing - 1
        End If

        ' The row's roster strip, clock strip and confirmed label all carry the row index as their
        ' Name.
        _rosterStrips(i).Name = "" & CStr(i)
        _rosterStrips(i).SetReadOnlySplit(IsReadOnly, ReadOnlyNote)
        _rosterStrips(i).Parent = GetShiftControlParent()
        ' The strip starts at x = 120, clear of the clock label, which spans x = 4 to 110.
        _rosterStrips(i).SetBounds(120, intTop, ColumnWidth, 22)

        ClockStrips(i).Name = "" & CStr(i)
        ClockStrips(i).Parent = GetShiftControlParent()
        ' The clock strip fills the RowSpacing gap above the roster strip. Its bottom edge is
        ' (intTop − RowSpacing + 1) + (RowSpacing + 1) = intTop + 2, so it overlaps the roster
        ' strip by two pixels.
        ClockStrips(i).SetBounds(120, intTop - RowSpacing + 1, ColumnWidth, RowSpacing + 1)

        _rosterStrips(i).Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        ClockStrips(i).Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right

        ' Selection, action, new-shift and manual-entry events of every roster strip go to the
        ' same form handlers.
        AddHandler _rosterStrips(i).SelectionChanged, AddressOf UpdateHoursForDay
        AddHandler _rosterStrips(i).ActionClicked, AddressOf UpdatePaidShifts
        AddHandler _rosterStrips(i).GetNewShiftRef, AddressOf LoadShiftFromStrip
        AddHandler _rosterStrips(i).ManualEntry, AddressOf EditStaffShift

        ' Dropping the touching borders makes the two strips read as one row. Mouse events are
        ' then handled from the clock strip.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            _rosterStrips(i).NoTopBorder = True
            ClockStrips(i).NoBottomBorder = True
            ClockStrips(i).NoText = True
            AddHandler ClockStrips(i).Refer_MouseDown, AddressOf HandleStripMouseDown
            AddHandler ClockStrips(i).Refer_MouseMove, AddressOf ForwardStripMouseEvent
            AddHandler ClockStrips(i).Refer_MouseUp, AddressOf HandleStripMouseUp
        End If

        ClockLabels(i) = New Label
        ClockLabels(i).Parent = GetShiftControlParent()
        ClockLabels(i).TextAlign = ContentAlignment.MiddleLeft
        ClockLabels(i).AutoEllipsis = True
        ClockLabels(i).SetBounds(4, intTop, 106, 22)

        HoursLabels(i) = New Label
        HoursLabels(i).Parent = GetShiftControlParent()
        HoursLabels(i).TextAlign = ContentAlignment.MiddleRight
        ' The label sits 10 px right of the strip. It is raised 1 px when confirmed marks are
        ' shown so the confirmed label at intTop + 9 fits below it, and is lowered 5 px otherwise.
        HoursLabels(i).SetBounds(120 + ColumnWidth + 10, CInt(intTop + IIf(ShowConfirmedMarks, -1, 5)), 50, 13)
        tipMain.SetToolTip(HoursLabels(i), "")

        ConfirmedLabels(i) = New Label
        ConfirmedLabels(i).AutoSize = False
        ConfirmedLabels(i).Font = New Font(ConfirmedLabels(i).Font.Name, 7.0F, FontStyle.Regular)
        ConfirmedLabels(i).SetBounds(120 + ColumnWidth + 10, intTop + 9, 50, 13)
        ConfirmedLabels(i).Name = "" & CStr(i)
        ConfirmedLabels(i).TextAlign = ContentAlignment.MiddleRight
        ' The confirmed label starts hidden, in a 7-point font.
        ConfirmedLabels(i).Visible = False
        ConfirmedLabels(i).Parent = GetShiftControlParent()
        ConfirmedLabels(i).Anchor = AnchorStyles.Top Or AnchorStyles.Right

        HoursLabels(i).Anchor = AnchorStyles.Top Or AnchorStyles.Right
        tipMain.SetToolTip(ConfirmedLabels(i), "")

        ' With the rebrand on, text turns white in dark mode. Alternate rows' clock labels take
        ' the alternate-row colour.
        If modRebrand.ENABLE_REBRAND Then
            ClockStrips(i).BackColor = GetRebrandBackground()
            ClockLabels(i).ForeColor = If(_comodMain.UseRebrandDarkMode(), Color.White, SystemColors.ControlText)
            HoursLabels(i).ForeColor = If(_comodMain.UseRebrandDarkMode(), Color.White, SystemColors.ControlText)
            ConfirmedLabels(i).ForeColor = If(_comodMain.UseRebrandDarkMode(), Color.White, SystemColors.ControlText)

            Dim clrAlt As Color
            If _comodMain.UseRebrandDarkMode() Then
                clrAlt = GetAltRowColour()
            Else
                clrAlt = Color.FromArgb(Colours.Standard.NewLookAltBackColor)
            End If
            ClockLabels(i).BackColor = If(blnAlt, clrAlt, GetRebrandBackground())
        End If

    End Sub

#End Region

    ''' <summary>
    ''' The action text of the strips. It is empty; the strips here show no
    ''' action button.
    ''' </summary>
    Private NotInheritable Class Messages
        ''' <summary>
        ''' Both strips are built with this value as their shift types.
        ''' </summary>
        Public Shared ReadOnly AllShiftTypes As String = String.Empty
    End Class

    ''' <summary>
    ''' The caption of the note dialog's button, the same as the form's own OK button.
    ''' </summary>
    Private NotInheritable Class LCL
        Public Const OK As String = "OK"
    End Class

    ''' <summary>
    ''' How the hours beside each row are shown, as in the row totals.
    ''' </summary>
    Private Const gccFormat4 As String = "#,###,###,##0.0"

End Class
End Namespace
