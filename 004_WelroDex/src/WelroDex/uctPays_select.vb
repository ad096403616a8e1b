' Paints the visible shift rows of the day group box, handles the hours/times view switch on the
' pays tab, and applies skin colours when the control paints. Painting walks a window of
' SHIFT_SELECTOR_COUNT rows starting at miTopVisibleLine, taking rows from mFiltered. Switching
' views reprints the roster with the new radHours state, refreshes the hour label, records the
' chosen view in LocOpts and saves the form layout.
Option Strict Off
Option Explicit On

Imports System.ServiceModel
Imports C1.Win.C1Schedule
Imports System.Drawing.Drawing2D

Namespace WelroDex
Partial Friend Class uctPays
    Inherits System.Windows.Forms.UserControl

    Private Sub grpDay_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles _grpDay.Paint
        If mbIniting Then Exit Sub

        Dim g = e.Graphics

        Dim nRowCount As Integer = 0
        Dim nVisibleRows As Integer
        Dim nRow As Integer

        If mbRosterByEmployee Then
            ' In by-employee mode each line is one day, so the count is the roster length: 14 when
            ' fortnightly, otherwise 7.
            nRowCount = CInt(IIf(GarviDex.FortnightlyRoster, 14, 7))
        Else
            nRowCount = mFiltered.Days(GetCurrentDayIndex()).Rows.Count
        End If

        nVisibleRows = SHIFT_SELECTOR_COUNT - 1
        nRow = 0

        ' Draws at most SHIFT_SELECTOR_COUNT lines and stops early at the end of the data; e.g.
        ' with 7 rows and miTopVisibleLine 5, only nRow 0 and 1 (days 5 and 6) are drawn.
        While nRow <= nVisibleRows
            If miTopVisibleLine + nRow >= nRowCount Then
                Exit While
            End If
            If mbRosterByEmployee Then
                ' Only the first row of each day is drawn in the employee view, placed at slot
                ' nRow.
                DrawLines(g, mFiltered.Days(miTopVisibleLine + nRow).Rows.Item(0), nRow)
            Else
                DrawLines(g, _
                        mFiltered.Days(GetCurrentDayIndex()).Rows.Item(miTopVisibleLine + nRow), _
                        nRow)

            End If
            nRow = nRow + 1
        End While

    End Sub


    Private Sub radHours_CheckedChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles radHours.CheckedChanged
        If mbInitialised Then
            ' CheckedChanged also fires for the button being cleared, so this guard lets only the
            ' newly selected button reprint and save.
            If radHours.Checked Then
                If mTSStaff Is Nothing Then
                    mTSStaff = App.RosterHelpers.CurrentStaff
                End If
                RosterPrinting2.RosterPrintHelper.PrintRoster(App.RosterHelpers.CurrentUsername, mTSStaff, Me.lvwSummary, GetDepartmentFilter(), App.RosterHelpers.RosterDate, Me.chkIncludeWorkedHoursOnly.Checked, _
                                                                mRoster, mSubmitted, Me.radHours.Checked)
                RefreshHourLabel()
                ReadLocOpts(Me.ParentForm, "uctPays", "POPULATE")
                ' Records that the hours view was chosen last, before the layout is saved.
                LocOpts.Roster.LastSelectedViewtimesOnPaysHoursTab = False
                SaveFormLayout(Me.ParentForm)
            End If
        End If
    End Sub

    Private Sub radTimes_CheckedChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles radTimes.CheckedChanged
        If mbInitialised Then
            If radTimes.Checked Then
                If mTSStaff Is Nothing Then
                    mTSStaff = App.RosterHelpers.CurrentStaff
                End If
                RosterPrinting2.RosterPrintHelper.PrintRoster(App.RosterHelpers.CurrentUsername, mTSStaff, Me.lvwSummary, GetDepartmentFilter(), App.RosterHelpers.RosterDate, Me.chkIncludeWorkedHoursOnly.Checked, _
                                                                mRoster, mSubmitted, Me.radHours.Checked)
                RefreshHourLabel()
                ReadLocOpts(Me.ParentForm, "uctPays", "POPULATE")
                LocOpts.Roster.LastSelectedViewtimesOnPaysHoursTab = True
                SaveFormLayout(Me.ParentForm)
            End If
        End If
    End Sub

    Private Sub uctPays_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        ' Theming is skipped when IsComponentValid returns true or the skin is not yet ready.
        If IsComponentValid(Me) Then Exit Sub
        If Not Helpers2.SkinModule.IsSkinReady Then Exit Sub
        Dim oTheme As clsSkin2.clTheme = Helpers2.SkinModule.CreateTheme()
        For Each pg As TabPage In Me.tbcPays.TabPages
            pg.ForeColor = SystemColors.ControlText
        Next
        Me.radHours.BackColor = oTheme.FormBody.BackColor.Value
        Me.radTimes.BackColor = oTheme.FormBody.BackColor.Value
        Me.radHours.ForeColor = oTheme.FormBody.ForeColor.Value
        Me.radTimes.ForeColor = oTheme.FormBody.ForeColor.Value
    End Sub
End Class
End Namespace
