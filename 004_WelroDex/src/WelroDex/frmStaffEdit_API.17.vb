' Formats and normalizes phone numbers typed on the staff form, and lays out a panel of seven day
' strips for the backup roster with a date label and a total label beside each. BuildRoster clears
' the panel, sizes the strip and label arrays from _stripCount, adds a header time strip, steps
' back from the chosen start date to an aligned day, then builds one strip per day before calling
' PopulateRosterStrips. Each day strip reports back through handlers: mouse-up rebuilds standard
' shifts, and a selection change sums that strip's splits into its total label.
Option Explicit On
Imports SolriNia

Namespace WelroDex
Partial Public Class frmStaffEdit_API
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reallocated on every BuildRoster; index i here matches TimeLabels(i) and _totalLabels(i).
    ''' </summary>
    Private LeaveStrips() As RosterStripAPIv2_0

    Private Sub OnMobileLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Inputs the formatter cannot handle come back unchanged, so leaving the field never
        ' blanks non-empty text.
        Me.txtMobile.Text = FormatMobile(Me.txtMobile.Text)
    End Sub

    Public Function FormatMobile(ByVal Mobilestring As String) As String
        Dim outputstring As String

        If String.IsNullOrEmpty(Mobilestring) = False Then
            ' Strips spaces, brackets and one message-table token, leaving only the characters
            ' that are parsed below.
            Dim strNumberOnly As String = Mobilestring.Replace(" ", "").Replace("(", "").Replace(")", "").Replace(StringTable.StringTable.GetMessageText(4832), "")

            ' Only text of exactly ten characters is reformatted; any other length is returned as
            ' typed.
            If Len(strNumberOnly) = 10 Then
                Dim num As Integer = 0

                ' A failed conversion is swallowed and leaves num at 0, which returns the original
                ' text.
                Try
                    num = CLng(strNumberOnly)
                Catch
                End Try

                If num = 0 Then
                    Return Mobilestring
                End If

                ' The length test in this expression is always true here, so the pattern starting
                ' with a literal zero is the one applied.
                outputstring = Format(CLng(strNumberOnly), If(Len(strNumberOnly) = 10, "(0###) ### ####", "(###) ### ####"))
            Else
                Return Mobilestring
            End If
            Return outputstring
        End If
        Return ""
    End Function

    Private Function NormalizeNumber(ByVal instring As String) As String

        ' Returns the cleaned digit text rather than the parsed number, so leading zeros survive;
        ' for example "(02) 9876 5432" becomes "0298765432". Empty, non-numeric or zero input
        ' gives "".
        If String.IsNullOrEmpty(instring) Then Return ""
        Dim strNumberOnly As String

        strNumberOnly = instring.Replace(" ", "").Replace("(", "").Replace(")", "").Replace(StringTable.StringTable.GetMessageText(4832), "").Trim
        Dim num As Long = 0
        Try
            num = CLng(strNumberOnly)
        Catch
        End Try
        If num = 0 Then
            Return ""
        End If

        Return strNumberOnly

    End Function


    ''' <summary>
    ''' Runs on a cancellable event but never cancels; it only unhooks the widening handler from
    ''' both pay level drop-downs.
    ''' </summary>
    Private Sub DetachDropDownHandlers(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        RemoveHandler Me.cboPayLevel.DropDown, AddressOf WidenPayLevelDropDown
        RemoveHandler Me.cboPayLevelAutoAdjust.DropDown, AddressOf WidenPayLevelDropDown
    End Sub

    Private Sub ResetTemplateSelection(sender As Object, e As EventArgs)
        If _comodFiles.GarviDex.ThisLocationIsPayrollBureau = True Then Exit Sub ' no need to adjust templates for users
        ' Resets the template to the first entry only on the tab whose caption matches the message
        ' text; the combo box needs at least one item for index 0.
        If Me.tbcMain.SelectedTab.Text = StringTable.StringTable.GetMessageText(417336) Then
            Me.cbTemplateName.SelectedIndex = 0
        End If
    End Sub


    Private Sub BuildRoster()
        Dim BusHrs As clGarviDexSettings.clBusHours

        Dim i As Integer
        Dim GroupTop As Integer
        Dim DayHrs As clGarviDexSettings.clBusHours
        Dim Sun As Date

        ' Disposing a control removes it from the panel's Controls, so index 0 is taken until the
        ' panel is empty.
        Do While Me.pnlLeaveStrips.Controls.Count > 0
            Me.pnlLeaveStrips.Controls(0).Dispose()
        Loop
        ' Strip width: panel width minus 220, leaving room for the 106-pixel date label on the
        ' left and the 50-pixel total label on the right.
        RowCount = pnlLeaveStrips.Width - 220
        ' The loop below fills indexes 0 to 6, so _stripCount must be at least 7.
        LeaveStrips = New RosterStripAPIv2_0(_stripCount - 1) {}
        TimeLabels = New Label(_stripCount - 1) {}
        _totalLabels = New Label(_stripCount - 1) {}

        BusHrs = _comodFiles.GarviDex.BusinessHours
        TimeStripControl = New TimeStrip(8, RowCount, 12, BusHrs.Span, BusHrs.BlockLength, New List(Of clPeriod))
        BusHrs = Nothing
        TimeStripControl.SetBounds(112, 12, 0, 0, BoundsSpecified.Location)
        TimeStripControl.Parent = Me.pnlLeaveStrips

        'Date Ranges for roster Backup
        Sun = dtpStartTemplateFrom.Value
        ' Steps back a day at a time until the date, formatted with the message-table pattern,
        ' reads the same as the first timesheet start date formatted the same way.
        While Sun.ToString(StringTable.StringTable.GetMessageText(52292)) <> _comodFiles.SiteSettings.StartDateOfFirstTimesheet.ToString(StringTable.StringTable.GetMessageText(52292))
            Sun = Sun.AddDays(-1)
        End While

        For i = 0 To 6
            DayHrs = _comodFiles.GarviDex.BusinessHours
            LeaveStrips(i) = New RosterStripAPIv2_0(False, GetType(RosterStripAPIv2_0), Sun.AddDays(i), DayHrs.Span, 6, CInt(DayHrs.BlockLength), _comodFiles.LocOpts.MinShiftMinutes, 0, New List(Of RosterStripAPIv2_0.RoleInfo), New List(Of Color), New List(Of Color), Nothing, Nothing,
                                Nothing, "1112", 60, Color.FromArgb(_comodFiles.Colours.Standard.StandardShiftTextColour), Color.FromArgb(_comodFiles.Colours.Standard.StandardShiftFillColour), Color.FromArgb(_comodFiles.Colours.Standard.ErrorShiftTextColour), Color.FromArgb(_comodFiles.Colours.Standard.ErrorShiftFillColour), False, False, False, False,
                                Nothing, Nothing, False, "", False, False, True)
            DayHrs = Nothing

            ' Rows are 22 pixels high with SelectedIndex as the gap; with SelectedIndex 3, row 2
            ' sits at 35 + 2 × 25 = 85.
            GroupTop = 35 + i * (22 + SelectedIndex)
            ' OnStripSelectionChanged reads the day index back as the second part of this name
            ' split on "_".
            LeaveStrips(i).Name = StringTable.StringTable.GetMessageText(236304) & CStr(i)
            LeaveStrips(i).Parent = Me.pnlLeaveStrips
            LeaveStrips(i).SetBounds(120, GroupTop, RowCount, 22)
            AddHandler LeaveStrips(i).MouseUp, AddressOf OnStripMouseUp
            AddHandler LeaveStrips(i).SelectionChanged, AddressOf OnStripSelectionChanged
            AddHandler LeaveStrips(i).BackupRosterStrip, AddressOf api

            Me.TimeLabels(i) = New Label
            Me.TimeLabels(i).Parent = Me.pnlLeaveStrips
            TimeLabels(i).TextAlign = ContentAlignment.MiddleLeft
            TimeLabels(i).AutoEllipsis = True
            TimeLabels(i).SetBounds(4, GroupTop, 106, 22)
            TimeLabels(i).Text = Format(Sun.AddDays(i), StringTable.StringTable.GetMessageText(52292)) & StringTable.StringTable.GetMessageText(429538) & Format(Sun.AddDays(i), StringTable.StringTable.GetMessageText(22826)) & ")"
            If AppSettings.ControlHelpers.CaptureInProgress = True Then
                TimeLabels(i).Font = New Font(TimeLabels(i).Font.Name, TimeLabels(i).Font.Size, FontStyle.Bold)
                AppSettings.ControlHelpers.EnsureMontserratFont(TimeLabels(i).Font)
            End If

            Me._totalLabels(i) = New Label
            _totalLabels(i).BackColor = Color.Transparent
            Me._totalLabels(i).Parent = Me.pnlLeaveStrips
            _totalLabels(i).TextAlign = ContentAlignment.MiddleRight
            _totalLabels(i).SetBounds(120 + RowCount + 10, GroupTop + 5, 50, 13)
        Next

        ' Runs only after every strip and label exists.
        PopulateRosterStrips()

    End Sub

    'handle events fired by clicking/dragging inside a backup roster day's time strip
    Private Sub OnStripMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        BuildStandardShifts()
    End Sub

    Private Sub OnStripSelectionChanged(ByVal sender As Object)
        Dim DayStrip As RosterStripAPIv2_0
        Dim SelectionLength As Single
        Dim l As Integer
        Dim WhichDay As Integer

        DayStrip = DirectCast(sender, RosterStripAPIv2_0)
        ' Recovers the row index from the name built in BuildRoster.
        WhichDay = CInt(DayStrip.Name.Split("_"c)(1))
        SelectionLength = 0

        ' For each split, subtracts one late-bound member from another, reads a further member of
        ' the result and divides by 60; splits giving 90 and 30 total 2, shown as "2.00".
        For l = 0 To DayStrip.SplitCount - 1
            'add up leave hours
            SelectionLength = SelectionLength + CallByName(CallByName(CallByName(DayStrip.ShiftRef, StringTable.StringTable.GetMessageText(304364), CallType.Get, l), StringTable.StringTable.GetMessageText(304380), CallType.Get) -
                                                           CallByName(CallByName(DayStrip.ShiftRef, StringTable.StringTable.GetMessageText(304364), CallType.Get, l), StringTable.StringTable.GetMessageText(63434), CallType.Get),
                                                           StringTable.StringTable.GetMessageText(304436), CallType.Get) / 60
        Next
        ' A zero total blanks the label instead of showing "0.00".
        If SelectionLength = 0 Then
            _totalLabels(WhichDay).Text = ""
        Else
            _totalLabels(WhichDay).Text = Format(SelectionLength, "0.00")
        End If
    End Sub

End Class
End Namespace
