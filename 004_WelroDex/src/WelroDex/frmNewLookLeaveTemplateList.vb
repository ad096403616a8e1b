' Shows one clickable row per leave-template week (or fortnight) inside a rounded panel, and
' raises SelectedLeaveTemplate with the 1-based number of the clicked row. RefreshList rebuilds
' the rows and stores the full content height in MaxHeight3, which SetSizing uses on every form
' resize to cap the container's height. Until RefreshList runs, MaxHeight3 is zero, so SetSizing
' shrinks the container to zero whenever the form is taller than 32 pixels. The rounded region and
' border are reapplied when the container paints or resizes.
Imports WelroDex.NewLook.Colours

Namespace WelroDex
Public Class frmNewLookLeaveTemplateList
    ''' <summary>
    ''' Carries the clicked row's Tag, the 1-based week number.
    ''' </summary>
    Event SelectedLeaveTemplate(ByVal WeekNumber As Integer)
    ''' <summary>
    ''' Height that fits both headings and every row.
    ''' </summary>
    Dim MaxHeight3 As Integer

    Sub New()
        InitializeComponent()

        modNewControls.DoubleBuffered(pnlFutureContainer).Set()

        SetRoundedRegion(pnlFutureContainer, 16)

        If ENABLE_REBRAND Then
            UpdateBrandTheme()
        End If

    End Sub


    Sub UpdateBrandTheme()

        Me.BackColor = REBRAND_BG

        Me.pnlFutureMainHeading.BackColor = REBRAND_MAGENTA
        Me.pnlFutureRosters.BackColor = REBRAND_BG

        Me.pnlFutureItemHeading.ForeColor = REBRAND_FG
        Me.pnlFutureItemHeading.BackColor = REBRAND_BG

        ' altcount counts only picker rows, so other child controls don't break the alternating
        ' stripe.
        Dim altcount = 0

        Dim count = pnlFutureRosters.Controls.Count - 1

        For i = 0 To count
            If TypeOf pnlFutureRosters.Controls(i) Is NewRosterDatePicker Then
                Me.pnlFutureRosters.Controls(i).ForeColor = REBRAND_FG

                pnlFutureRosters.Controls(i).BackColor = If(altcount Mod 2 = 0, ALT_ROW, REBRAND_BG)

                altcount += 1
            End If

        Next

    End Sub


    Private Sub OnFormResize(ByVal a As Object, ByVal b As EventArgs) Handles Me.Resize
        SetSizing()
    End Sub

    Private Sub SetSizing()

        ' Example: with MaxHeight3 = 400, a 500-tall form gives 468, so the container stays 400
        ' and is not bottom-anchored; a 300-tall form gives 268, and the container stretches with
        ' the form.
        Dim newheight = Me.Height - 32

        If newheight <= MaxHeight3 Then
            Me.pnlFutureContainer.Height = newheight
            Me.pnlFutureContainer.Anchor = CType(AnchorStyles.Top + AnchorStyles.Bottom + AnchorStyles.Left + AnchorStyles.Right, AnchorStyles)
        Else
            Me.pnlFutureContainer.Height = MaxHeight3
            Me.pnlFutureContainer.Anchor = CType(AnchorStyles.Top + AnchorStyles.Left + AnchorStyles.Right, AnchorStyles)
        End If
    End Sub

    Sub RefreshList()

        Dim rowTop As Integer
        Dim count As Integer
        Dim itemHeight As Integer

        Me.SuspendLayout()
        ControlTools.ControlLayout.BeginUpdate(Me)
        ' Runs backwards because disposing a child removes it from the collection and shifts later
        ' indexes.
        For j = pnlFutureRosters.Controls.Count - 1 To 0 Step -1
            If TypeOf pnlFutureRosters.Controls(j) Is NewRosterDatePicker Then pnlFutureRosters.Controls(j).Dispose()
        Next
        pnlFutureRosters.Controls.Clear()

        rowTop = 0
        count = 0

        ' A throwaway picker supplies the default row height for MaxHeight3.
        Using r As New NewRosterDatePicker
            itemHeight = r.Height
        End Using

        For i = 0 To SiteSettings.LeaveTemplate.WeekCount - 1
            Dim pnlFutureItemName As New NewRosterDatePicker

            With pnlFutureItemName
                .UseTextInsteadOfDates = True
                ' Example: i = 0 gives "WEEK NUMBER 1", or "FORTNIGHT NUMBER 1" on fortnightly
                ' rosters.
                .Text1 = (If(GarviDex.FortnightlyRoster, "FORTNIGHT ", "WEEK ") & "NUMBER " & (i + 1).ToString)
            End With

            If i Mod 2 = 0 Then
                If ENABLE_REBRAND Then
                    pnlFutureItemName.ForeColor = REBRAND_FG
                End If
                pnlFutureItemName.BackColor = ALT_ROW
            Else
                pnlFutureItemName.BackColor = If(ENABLE_REBRAND, REBRAND_BG, Color.White)
            End If

            pnlFutureItemName.Parent = Me.pnlFutureRosters
            pnlFutureItemName.Width = Me.pnlFutureRosters.Width

            pnlFutureItemName.Top = rowTop

            ' GoToWeek sends this Tag as the event's week number.
            pnlFutureItemName.Tag = i + 1

            rowTop += pnlFutureItemName.Height

            count += 1

            pnlFutureItemName.Anchor = CType(AnchorStyles.Top + AnchorStyles.Left + AnchorStyles.Right, AnchorStyles)
            AddHandler pnlFutureItemName.Click, AddressOf GoToWeek

        Next

        ' Example: headings of 40 and 30 plus 4 rows of 25 give 170.
        MaxHeight3 = Me.pnlFutureMainHeading.Height + Me.pnlFutureItemHeading.Height + count * itemHeight

        SetSizing()

        ControlTools.ControlLayout.EndUpdate(Me)

        Me.ResumeLayout()

        Me.Refresh()
    End Sub
    Private Sub GoToWeek(a As Object, b As EventArgs)
        ' The cast holds because RefreshList attaches this handler only to picker rows.
        Dim dp = CType(a, NewRosterDatePicker)
        RaiseEvent SelectedLeaveTemplate(CInt(dp.Tag))
    End Sub

    Private Sub pnlFutureContainer_Paint(ByVal a As Object, ByVal b As PaintEventArgs) Handles pnlFutureContainer.Paint
        DrawRoundedRectangle(pnlFutureContainer, b.Graphics, Color.FromArgb(229, 229, 229), 16)
    End Sub

    Private Sub pnlFutureContainer_Resize(ByVal a As Object, ByVal b As EventArgs) Handles pnlFutureContainer.Resize
        ' The region is reset before drawing so the border follows the new size.
        Using g = Graphics.FromHwnd(pnlFutureContainer.Handle)
            SetRoundedRegion(pnlFutureContainer, 16)
            DrawRoundedRectangle(pnlFutureContainer, g, Color.FromArgb(229, 229, 229), 16)
        End Using
    End Sub

End Class
End Namespace
