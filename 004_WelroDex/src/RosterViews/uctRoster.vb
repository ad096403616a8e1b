' Extends the pays roster control with its new-look behaviour: it sets the hours and cost
' captions, switches between roster-by-day and roster-by-staff-member, draws rounded magenta panel
' borders, draws divider lines under the lowest visible roster strip, and handles the sort
' selector. Toggling the staff-member option rewrites the day selector's captions, resets it to
' the first entry, stores the choice in local options and then rebuilds the captions. Choosing a
' sort maps the combo text to an enmRosterSort value, applies it, saves it and refreshes the view,
' then blanks the combo without re-entering the handler.
Imports WelroDex
Imports WelroDex.modEnums
Imports WelroDex.NewLook.Colours

Namespace RosterViews
Partial Friend Class uctPaysNewLook
    Inherits uctPays

    ''' <summary>
    ''' When True, SyncRosterOptions returns at once without touching the selector or the saved
    ''' options.
    ''' </summary>
    Private newRoster As Boolean
#If False Then ' repeats the fields of uctPaysNewLook in RosterViews/uctPaysNewLook.vb
    Private _rosterSortOption As enmRosterSort

    Friend WithEvents pnlMain As Panel
    Friend WithEvents cboSort As NewCombo
#End If

    ''' <summary>
    ''' By day, each caption ends with RosterDate plus the selected index in days, so index 2 shows
    ''' the date two days after the roster start. By staff member, the hours caption uses
    ''' scrDays(False) and the cost caption picks one of two texts depending on whether the roster
    ''' is fortnightly.
    ''' </summary>
    Private Sub UpdateHoursLabels()
        If chkRosterByStaffMember.Checked = False Then
            nllbHoursFor.Text = StringTable.StringTable.GetMessageText(996872) & Format(App.RosterHelpers.RosterDate.AddDays(scrDays.SelectedIndex), StringTable.StringTable.GetMessageText(219136))
            nlbCostFor.Text = StringTable.StringTable.GetMessageText(996916) & Format(App.RosterHelpers.RosterDate.AddDays(scrDays.SelectedIndex), StringTable.StringTable.GetMessageText(219136))
        Else
            nllbHoursFor.Text = StringTable.StringTable.GetMessageText(996872) & scrDays(False)
            nlbCostFor.Text = StringTable.StringTable.GetMessageText(996916) & If(_comodFiles.GarviDex.FortnightlyRoster, StringTable.StringTable.GetMessageText(125882), StringTable.StringTable.GetMessageText(125904))
        End If
    End Sub

    ''' <summary>
    ''' The selector's captions are replaced before the index is reset to 0, so the index refers to
    ''' the new list when the captions are rebuilt at the end.
    ''' </summary>
    Private Sub SyncRosterOptions(sender As Object, e As EventArgs)
        If newRoster Then Exit Sub

        If chkRosterByStaffMember.Checked Then
            ApplyPawsText(scrDays, StringTable.StringTable.GetMessageText(996858))
        Else
            ApplyPawsText(scrDays, StringTable.StringTable.GetMessageText(32112))
        End If

        scrDays.SelectedIndex = 0

        ' Local options are read again just before the flag is set, so the write saves the other
        ' current values with it.
        Call _comodSerialise.ReadLocOpts(Me.ParentForm, "", "")
        _comodFiles.LocOpts.Roster.LastSelectedRosterByEmployee = chkRosterByStaffMember.Checked
        Call _comodSerialise.WriteLocOpts(Me.ParentForm)
        ExtSetRosterByEmployee(chkRosterByStaffMember.Checked)

        UpdateHoursLabels()
    End Sub

    Private Sub OnPanelPaint(sender As Object, e As PaintEventArgs)
        ' Radius 16 here must match ApplyRoundedCorners so the painted border lines up with the
        ' clipped region.
        Call DrawRoundedRectangle(Me.pnlMain, e.Graphics, REBRAND_MAGENTA, 16)
    End Sub

    ''' <summary>
    ''' Clips the panel to a rounded region and draws the border at once through a Graphics taken
    ''' from the handle, outside any paint cycle.
    ''' </summary>
    Private Sub ApplyRoundedCorners(sender As Object, e As EventArgs)
        Using g As Graphics = Graphics.FromHwnd(Me.pnlMain.Handle)

            SetRoundedRegion(Me.pnlMain, 16)

            Call DrawRoundedRectangle(Me.pnlMain, g, REBRAND_MAGENTA, 16)

        End Using
    End Sub

    ''' <summary>
    ''' The lowest visible RosterStrip sets the line ends. For example, a strip at Left 10 with
    ''' mBlocks.Right 500 and Bottom 300 gives a horizontal line at y 300 ending at x 510, plus a
    ''' vertical line at Me.Left from 0 down to 300. With no visible strip, both ends stay at 0.
    ''' </summary>
    Private Sub PaintStripDividers(sender As Object, e As PaintEventArgs)
        Dim i As Integer
        Dim max As Integer
        Dim ctl As Control
        Dim w As Integer

        max = 0
        i = 0
        w = 0

        For Each ctl In Me.pnlPays.Controls

            If ctl.Visible Then

                If TypeOf ctl Is RosterStrip Then

                    If ctl.Bottom > max Then
                        max = ctl.Bottom
                        i = CType(ctl, RosterStrip).mBlocks.Right
                        w = ctl.Left
                    End If

                End If

            End If

        Next

        Using p As New Drawing.Pen(System.Drawing.Color.FromArgb(255, 232, 232, 232))
            e.Graphics.DrawLine(p, GetControlLeftOffset(Me), max, i + w, max)
            e.Graphics.DrawLine(p, Me.Left, 0, Me.Left, max)
        End Using
    End Sub

    ''' <summary>
    ''' Same calculation as PaintStripDividers, but it draws straight onto pnlPays through its
    ''' handle, so it can run from events that have no paint arguments.
    ''' </summary>
    Private Sub PaintPayDividers(sender As Object, e As EventArgs)
        Dim i As Integer
        Dim max As Integer
        Dim ctl As Control
        Dim w As Integer

        Using g As Graphics = Graphics.FromHwnd(Me.pnlPays.Handle)

            max = 0
            i = 0
            w = 0

            For Each ctl In Me.pnlPays.Controls

                If ctl.Visible Then

                    If TypeOf ctl Is RosterStrip Then

                        If ctl.Bottom > max Then
                            max = ctl.Bottom
                            i = CType(ctl, RosterStrip).mBlocks.Right
                            w = ctl.Left
                        End If

                    End If

                End If

            Next

            Using p As New Drawing.Pen(System.Drawing.Color.FromArgb(255, 232, 232, 232))
                g.DrawLine(p, GetControlLeftOffset(Me), max, i + w, max)
                g.DrawLine(p, Me.Left, 0, Me.Left, max)
            End Using

        End Using
    End Sub

    Private Sub OnSortChanged(sender As Object, e As EventArgs)

        ' Text that matches none of the cases leaves the previous sort option in place, and that
        ' option is applied and saved again.
        Select Case cboSort.Text

            Case StringTable.StringTable.GetMessageText(137930)

                _rosterSortOption = enmRosterSort.START_TIME

            Case StringTable.StringTable.GetMessageText(991824)

                _rosterSortOption = enmRosterSort.END_TIME

            Case StringTable.StringTable.GetMessageText(991742)

                _rosterSortOption = enmRosterSort.DEPARTMENT_ALPHA

            Case StringTable.StringTable.GetMessageText(991782)

                _rosterSortOption = enmRosterSort.DEPARTMENT_CUSTOM

            Case StringTable.StringTable.GetMessageText(991714)

                _rosterSortOption = enmRosterSort.PAYROLL_CODE

            Case StringTable.StringTable.GetMessageText(25656)

                _rosterSortOption = enmRosterSort.SURNAME_OR_DISPLAY_NAME

            Case StringTable.StringTable.GetMessageText(991690)

                _rosterSortOption = enmRosterSort.FIRST_NAME_OR_DISPLAY_NAME

            Case StringTable.StringTable.GetMessageText(991844)

                _rosterSortOption = enmRosterSort.ROSTER_BY_EMPLOYEE

            Case StringTable.StringTable.GetMessageText(702474)

                _rosterSortOption = enmRosterSort.ROLE

            Case StringTable.StringTable.GetMessageText(991884)

                _rosterSortOption = enmRosterSort.START_TIME_ROLE_EMPNAME

        End Select

        ApplyRosterSort(_rosterSortOption)

        Call _comodSerialise.ReadLocOpts(Me.ParentForm, "", "")

        _comodFiles.LocOpts.Roster.RosterSortingOption = Me._rosterSortOption

        SaveFormLocation(Me.ParentForm)

        Call RefreshFiltersFromPays()
        Call Me.RefreshMe(0)

        ' The handler is detached so that clearing the text does not raise SelectedIndexChanged
        ' and re-run the sort.
        RemoveHandler cboSort.SelectedIndexChanged, AddressOf OnSortChanged

        Me.cboSort.Text = ""

        AddHandler cboSort.SelectedIndexChanged, AddressOf OnSortChanged

    End Sub

End Class
End Namespace
