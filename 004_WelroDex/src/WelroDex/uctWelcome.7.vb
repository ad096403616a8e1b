' Fills a column of roster buttons and handles the welcome panel's toolbar actions. The value of a
' vertical scroll bar chooses which slice of roster start dates fills the buttons btnApp_0 to
' btnApp_6. At the top of the list, btnApp_0 becomes a "Create New Roster" entry. Each date button
' keeps its start date in Tag, and its caption pairs the date range with a relative label from
' GetWeekText. The click handler relies on that caption text and Tag, so the two methods must stay
' in step. Most other handlers only raise events for the host, but the availability and leave
' handlers pause SportalTimerCheck around theirs.
Imports C1.Win.C1FlexGrid
Imports System.Windows.Forms.ComboBox
Imports WelroDex.Cloud
Imports System.Drawing.Drawing2D

Namespace WelroDex
Partial Friend Class uctWelcome
    Inherits System.Windows.Forms.UserControl

    ' Repeats SportalTimerCheck of uctWelcome.4.Designer.vb (line 5), the WithEvents copy that is built.
#If False Then
    Private Property SportalTimerCheck As Timer
#End If

    ''' <summary>
    ''' Builds a button with the given bounds and a bold 9.75pt font, adds it to this control and
    ''' returns it. No click handler is attached here.
    ''' </summary>
    Private Function CreatePanelButton(Name As String, Text As String, Left As Integer, Top As Integer, Width As Integer, Height As Integer) As Button

        Dim oButton As New Button

        oButton.SetBounds(Left, Top, Width, Height)
        oButton.Font = New Font(Global.StringTable.StringTable.GetMessageText(213860), 9.75, FontStyle.Bold)
        oButton.Text = Text
        oButton.Name = Name

        ' In Visual Basic, Nothing for a Color is Color.Empty, so both colours follow the parent
        ' control until they are set explicitly.
        oButton.BackColor = Nothing
        oButton.ForeColor = Nothing


        Me.Controls.Add(oButton)

        Return oButton

    End Function

    Private Sub vsbMain_ValueChanged(sender As Object, e As System.EventArgs)
        Dim i As Integer
        Dim vsb As VScrollBar
        Dim btn As Button
        Dim weekStart As Date
        Dim addWeekStart As Date
        Dim RosterFileDates As List(Of String)

        ' The date list is fetched again on every scroll change, so the buttons always reflect the
        ' current roster files. Each entry is a string that is later converted to a Date.
        RosterFileDates = _comodMain.GetRosterFileDates(Me.Parent, Date.MinValue, False, False, False, True, Nothing, True, False, Nothing)
        vsb = CType(sender, VScrollBar)
        Global.App.RosterHelpers.MaxRows = vsb.Value

        i = 0
        btn = Me.Controls.Item("btnApp_0")

        'check for create new roster
        If vsb.Value <> 1 Then
            weekStart = CType(RosterFileDates(vsb.Value - 2), Date)
            ' Adding 13 or 6 days gives the last day of a 14- or 7-day period, so the caption
            ' shows an inclusive range.
            addWeekStart = weekStart.AddDays(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))
            btn.Text = Strings.Format(weekStart, "d") & " - " & Strings.Format(addWeekStart, "d") & vbNewLine & GetWeekText(weekStart)
            btn.Tag = weekStart
            btn.BackColor = SystemColors.Control
            btn.ForeColor = Color.Green

            ' A finalised roster is shown as black text on green. Any other roster is shown as
            ' green text on the default control colour.
            If _comodFiles.FinalisedRosters IsNot Nothing Then
                If _comodFiles.FinalisedRosters.ContainsDate(CDate(btn.Tag)) Then
                    btn.BackColor = Color.Green
                    btn.ForeColor = Color.Black
                End If
            End If
        Else
            btn.Text = "Create New Roster"
            btn.BackColor = SystemColors.Control
            btn.ForeColor = Color.Black
        End If

        Dim x As Integer
        Dim y As Integer

        ' Worked example: at value 3, btnApp_0 shows index 1, and the loop fills btnApp_1 to
        ' btnApp_6 with indices 2 to 7. The loop stops after six buttons or at the end of the
        ' list, whichever comes first.
        Dim vb1 As Integer = vsb.Value - 1
        y = (RosterFileDates.Count - 1)
        x = vb1

        While x <= y
            i += 1
            If i > 6 Then Exit While

            btn = Me.Controls.Item("btnApp_" & CStr(i))

            weekStart = CType(RosterFileDates(x), Date)
            addWeekStart = weekStart.AddDays(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))
            btn.Text = Strings.Format(weekStart, "d") & " - " & Strings.Format(addWeekStart, "d") & vbNewLine & GetWeekText(weekStart)
            btn.Tag = weekStart
            btn.BackColor = SystemColors.Control
            btn.ForeColor = Color.Green

            If _comodFiles.FinalisedRosters IsNot Nothing Then
                If _comodFiles.FinalisedRosters.ContainsDate(CDate(btn.Tag)) Then
                    btn.BackColor = Color.Green
                    btn.ForeColor = Color.Black
                End If
            End If

            x += 1

        End While
    End Sub

    Private Function GetWeekText(StartDate As Date) As String

        Dim ret As String
        Dim d1 As Date
        Dim d2 As Date
        Dim d3 As Date
        Dim d4 As String
        Dim DaysDiff As Integer
        Dim td As TimeSpan

        ' d1 is the first day after the period, and d2 is today at midnight. A period is current
        ' when StartDate <= today < d1.
        d1 = StartDate.AddDays(IIf(_comodFiles.GarviDex.FortnightlyRoster, 14, 7))
        d3 = Now
        d2 = New Date(d3.Year, d3.Month, d3.Day)

        If _comodFiles.GarviDex.FortnightlyRoster Then
            d4 = Global.StringTable.StringTable.GetMessageText(125882)
        Else : d4 = Global.StringTable.StringTable.GetMessageText(125904)
        End If

        If d2.CompareTo(StartDate) >= 0 And d2.CompareTo(d1) < 0 Then
            'Current
            ret = Global.StringTable.StringTable.GetMessageText(918146) & d4 & Global.StringTable.StringTable.GetMessageText(16844)
        ElseIf d2.CompareTo(StartDate) > 0 Then
            'Past
            td = d2.Subtract(StartDate)
            ' Worked example (weekly): a start 10 days ago gives 10 < 14, which uses the short
            ' past label. A start 20 days ago gives the counted label with Fix(20 / 7) = 2.
            DaysDiff = CInt(td.TotalDays)
            If DaysDiff < IIf(_comodFiles.GarviDex.FortnightlyRoster, 14, 7) * 2 Then
                ret = Global.StringTable.StringTable.GetMessageText(918176) & d4 & Global.StringTable.StringTable.GetMessageText(16844)
            Else
                ret = Global.StringTable.StringTable.GetMessageText(16838) & CStr(Fix(DaysDiff / IIf(_comodFiles.GarviDex.FortnightlyRoster, 14, 7))) & Global.StringTable.StringTable.GetMessageText(4832) & d4 & Global.StringTable.StringTable.GetMessageText(1012572)
            End If
        Else
            'Future
            td = d1.Subtract(d2)
            ' Future distances are measured from d1, not from StartDate. Worked example (weekly):
            ' a start 10 days ahead gives d1 - today = 17 > 14, so the count is Fix(16 / 7) = 2.
            DaysDiff = CInt(td.TotalDays)
            If DaysDiff <= IIf(_comodFiles.GarviDex.FortnightlyRoster, 14, 7) * 2 Then
                ret = Global.StringTable.StringTable.GetMessageText(918206) & d4 & Global.StringTable.StringTable.GetMessageText(16844)
            Else
                ret = Global.StringTable.StringTable.GetMessageText(16838) & CStr(Fix((DaysDiff - 1) / IIf(_comodFiles.GarviDex.FortnightlyRoster, 14, 7))) & Global.StringTable.StringTable.GetMessageText(4832) & d4 & Global.StringTable.StringTable.GetMessageText(1012588)
            End If
        End If

        Return ret

    End Function

    Private Sub btnRoster_Click(sender As System.Object, e As System.EventArgs)
        Dim oButton As Button
        oButton = CType(sender, Button)

        ' This literal must match the caption set in vsbMain_ValueChanged. Any other caption is
        ' treated as a date button, and its Tag is converted back to the start date.
        If oButton.Text = "Create New Roster" Then
            RaiseEvent NewRoster_Clicked()
        Else
            RaiseEvent OpenRoster_Clicked(CDate(oButton.Tag))
        End If

    End Sub

    Private Sub btntheme_Click(sender As System.Object, e As System.EventArgs)

        ' When Access is set, only the skin preview is offered, and ChangeTheme_Clicked is raised
        ' only if the preview returns True. The format question is never reached in that case.
        If _comodFiles.Access IsNot Nothing Then
            If Global.Helpers2.SkinModule.ShowSkinPreview(Me.Parent) Then RaiseEvent ChangeTheme_Clicked()
            Exit Sub
        End If


        If Global.MessageDialogs.MessageBoxCompat.ShowMessage(Me.Parent, "Do you want to switch the roster format?", MsgBoxStyle.YesNo, Nothing) = DialogResult.Yes Then

            ' The settings are loaded before the flag is set and saved after it, so the load
            ' cannot replace the new value.
            LoadMachineSettings()
            _comodFiles.Machine.UseNewLook = True
            SaveMachineSettings()

            RaiseEvent NewLookTheme_Clicked()
        End If

    End Sub

    Private Sub btnExit_Click(sender As System.Object, e As System.EventArgs)
        RaiseEvent Exit_Clicked()
    End Sub
    Private Sub btnChangeLog_Click(sender As System.Object, e As System.EventArgs)
        RaiseEvent ChangeLog_Clicked()
    End Sub
    Private Sub btnAuditLog_Click(sender As Object, e As EventArgs)
        RaiseEvent AuditLog_Clicked()
    End Sub

    Private Sub btnAvailability_Click(sender As Object, e As EventArgs)

        ' The timer is off while the event's handlers run, so it cannot tick during them. It is
        ' then restarted at a 10-second interval, and the button's image is cleared.
        SportalTimerCheck.Enabled = False

        RaiseEvent Availability_Clicked()

        SportalTimerCheck.Enabled = True
        SportalTimerCheck.Interval = 10000

        AvailabilityButton.Image = Nothing

    End Sub

    Private Sub btnLeave_Click(sender As Object, e As EventArgs)

        ' Same pattern as the availability handler: the timer is paused around the event,
        ' restarted at 10 seconds, and the button's image is cleared.
        SportalTimerCheck.Enabled = False

        RaiseEvent Leave_Clicked()

        SportalTimerCheck.Enabled = True
        SportalTimerCheck.Interval = 10000

        LeaveButton.Image = Nothing

    End Sub

    Private Sub btnAbout_Click(sender As Object, e As EventArgs)
        Dim x As New Global.AboutDialogs.AboutForm()
        ' The About form is passed to ShowMDIChild with this control as its owner.
        ' btnPublish_Click follows the same pattern.
        ShowMDIChild(x, Me)
    End Sub
    Private Sub btnHelp_Click(sender As Object, e As EventArgs)
        _comodMain.StartVideoAssist()
    End Sub
    Private Sub btnPublish_Click(sender As Object, e As EventArgs)
        Dim x As New frmPublish
        ShowMDIChild(x, Me)
    End Sub

    Private Sub btnSwitchSites_Click(sender As Object, e As EventArgs)
        RaiseEvent SwitchSites_Clicked()
    End Sub

End Class
End Namespace
