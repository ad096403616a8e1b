' Shows one clickable row per week of the rotating roster and raises SelectedRotation with that
' row's 1-based week number. RefreshList rebuilds the rows and stores their natural height in
' tmpHeight. ResizeList then caps the rounded container at that height. The paint and resize
' handlers redraw the rounded region and border whenever the container changes size.
Imports WelroDex.NewLook.Colours

Namespace WelroDex
Public Class frmNewLookRotationList

    ''' <summary>
    ''' The argument is the clicked row's Tag, so week 1 is the first row.
    ''' </summary>
    Public Event SelectedRotation(ByVal WeekNumber As Integer)

    ''' <summary>
    ''' Headings plus all rows, set by RefreshList. It stays 0 until then, so ResizeList shrinks the
    ''' container to zero height.
    ''' </summary>
    Private tmpHeight As Integer

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

        ' Make the panel have rounded edges
        modNewControls.DoubleBuffered(pnlFutureContainer).Set()
        SetRoundedRegion(pnlFutureContainer, 16)

        ' Rebrand Theme Modifications
        If ENABLE_REBRAND = False Then Return
        UpdateBrandTheme()
    End Sub

    Public Sub UpdateBrandTheme()
        Me.BackColor = modNewLookColours.REBRAND_BG
        pnlFutureMainHeading.BackColor = modNewLookColours.REBRAND_MAGENTA
        pnlFutureRosters.BackColor = modNewLookColours.REBRAND_BG
        pnlFutureItemHeading.ForeColor = modNewLookColours.REBRAND_FG
        pnlFutureItemHeading.BackColor = modNewLookColours.REBRAND_BG

        RefreshList()
    End Sub

    Public Sub RefreshList()
        Dim rowTop, rowCount, l As Integer

        Me.SuspendLayout()
        ControlTools.ControlLayout.SuspendDrawing(Me)
        ' Disposing a control removes it from Controls, so walking backwards keeps the remaining
        ' indices valid.
        For k As Integer = pnlFutureRosters.Controls.Count - 1 To 0 Step -1
            pnlFutureRosters.Controls(k).Dispose()
        Next
        pnlFutureRosters.Controls.Clear()

        rowTop = 0
        rowCount = 0
        ' A throwaway picker gives the default row height used in the tmpHeight sum.
        Using mP As New NewRosterDatePicker
            l = mP.Height
        End Using

        ' A WeekCount of 0 gives -1, so the loop adds no rows.
        Dim maxWeek As Integer = _comodFiles.SiteSettings.RotatingRosters.WeekCount - 1

        For i As Integer = 0 To maxWeek
            Dim nP As New NewRosterDatePicker
            nP.UseTextInsteadOfDates = True

            nP.Text1 = If(_comodFiles.GarviDex.FortnightlyRoster, "FUTURE ROTATION: ", "ROTATION: ") & "WEEK " & (i + 1).ToString

            ' Even indexes, which are weeks 1, 3 and 5, get the alternate row colour.
            If i Mod 2 = 0 Then
                If ENABLE_REBRAND Then nP.ForeColor = modNewLookColours.REBRAND_FG
                nP.BackColor = modNewLookColours.ALT_ROW
            Else
                If ENABLE_REBRAND = False Then
                    nP.BackColor = Color.White
                Else
                    nP.BackColor = modNewLookColours.REBRAND_BG
                End If
                If ENABLE_REBRAND Then nP.ForeColor = modNewLookColours.REBRAND_FG
            End If

            nP.Parent = pnlFutureRosters
            nP.Width = pnlFutureRosters.Width
            nP.Top = rowTop
            nP.Tag = i + 1
            rowTop += nP.Height
            rowCount += 1
            nP.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
            AddHandler nP.Click, AddressOf RotationPicker_Click
        Next

        ' For example, headings of 30 and 20 with 4 rows of 25 give 150.
        tmpHeight = pnlFutureMainHeading.Height + pnlFutureItemHeading.Height + rowCount * l
        ResizeList()

        ControlTools.ControlLayout.ResumeDrawing(Me)
        Me.ResumeLayout()
        Me.Refresh()
    End Sub

    Private Sub frmNewLookRotationList_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ResizeList()
    End Sub

    Private Sub ResizeList()
        ' With tmpHeight 150, a form 400 high gives the container 150 and no bottom anchor, so it
        ' stops growing. A form 120 high gives 88 with a bottom anchor, so the container tracks
        ' the form.
        Dim newHeight As Integer = Me.Height - 32
        ' set the maximum height of the panel
        If newHeight > tmpHeight Then
            pnlFutureContainer.Height = tmpHeight
            pnlFutureContainer.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
            Return
        End If
        ' resize the future container
        pnlFutureContainer.Height = newHeight
        pnlFutureContainer.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
    End Sub

    Private Sub RotationPicker_Click(sender As Object, e As EventArgs)
        Dim c As NewRosterDatePicker = CType(sender, NewRosterDatePicker)
        RaiseEvent SelectedRotation(CInt(c.Tag))
    End Sub

    Private Sub pnlFutureContainer_Paint(sender As Object, e As PaintEventArgs) Handles pnlFutureContainer.Paint
        DrawRoundedRectangle(pnlFutureContainer, e.Graphics, Color.FromArgb(255, 229, 229, 229), 16)
    End Sub

    Private Sub pnlFutureContainer_Resize(sender As Object, e As EventArgs) Handles pnlFutureContainer.Resize
        ' The region has a fixed shape, so it must be rebuilt for the new size before the border
        ' is drawn.
        Using gx As Graphics = Graphics.FromHwnd(pnlFutureContainer.Handle)
            SetRoundedRegion(pnlFutureContainer, 16)
            DrawRoundedRectangle(pnlFutureContainer, gx, Color.FromArgb(255, 229, 229, 229), 16)
        End Using
    End Sub

End Class
End Namespace
