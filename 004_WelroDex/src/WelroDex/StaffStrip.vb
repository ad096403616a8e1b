' Shows a strip of per-hour staff counts beneath a time span split into fixed-minute blocks, with
' one centred label per whole hour and light grey grid lines painted between hours. The
' constructor keeps a copy of the span and calls Initialise, which builds clBlocks for the width,
' counts the whole hours and creates one label for each. SetStaffDuringHour then fills a label by
' hour index, where index 0 is the first whole hour found, not the span's first block. On resize
' the blocks are rebuilt from the stored span and the labels are moved and re-fonted to match,
' while painting draws the grid from the current blocks.
Option Strict On
Option Compare Binary
Option Explicit On

Imports ObsaTo

Namespace WelroDex
Public Class StaffStrip
    Private mBlocks As clBlocks
    ''' <summary>
    ''' One label per whole hour, in the order Initialise finds them; Nothing until Initialise sizes
    ''' it.
    ''' </summary>
    Private lblCount() As Label

    ''' <summary>
    ''' Start of the first hour that got a label; only set while still Nothing, so a later
    ''' Initialise call leaves it unchanged.
    ''' </summary>
    Public FirstHour As clTime = Nothing
    Public HourCount As Integer = 0
    Private miBlockMins As Integer
    ''' <summary>
    ''' Resize rebuilds the blocks from this copy of the constructor's span, not from a span later
    ''' passed to Initialise.
    ''' </summary>
    Private mSpan As clPeriod

    ''' <summary>
    ''' Point sizes between which each label's font is chosen.
    ''' </summary>
    Private LARGE_FONT_SIZE As Single = 8.25
    Private SMALL_FONT_SIZE As Single = 6

    Sub New(ByVal Width As Integer, ByVal Height As Integer, ByVal Span As clPeriod, ByVal BlockMinutes As Integer)
        InitializeComponent()

        Me.DoubleBuffered = True

        Me.mSpan = Clone(Of clPeriod)(Span)

        Initialise(Width, Height, Span, BlockMinutes)
    End Sub

    Public Sub SetStaffDuringHour(ByVal Hour As Integer, _
                                  ByVal Count As Single, _
                                  Optional ByVal StaffCount As Single = 0.0!, _
                                  Optional ByVal TextColor As Color? = Nothing)
        ' Hours past the last label are ignored, so callers may pass more hours than the strip
        ' shows.
        If (Hour < lblCount.Length) Then
            ' A zero count blanks the label instead of showing 0.
            If Count = 0 Then
                lblCount(Hour).Text = ""
            Else
                ' With the ratio option the text is staff over count, e.g. StaffCount 3 and Count
                ' 4 give "3/4".
                If LocOpts.Roster.SetRatio Then
                    lblCount(Hour).Text = StaffCount.ToString + "/" + Count.ToString
                Else
                    lblCount(Hour).Text = Count.ToString
                End If
            End If

            ' Under the rebrand a missing colour keeps the label's current colour, such as the
            ' white set for dark mode; otherwise it falls back to black.
            If ENABLE_REBRAND Then
                If TextColor.HasValue Then
                    Me.lblCount(Hour).ForeColor = TextColor.Value
                End If
            Else
                If Not TextColor.HasValue Then
                    TextColor = Color.Black
                End If

                Me.lblCount(Hour).ForeColor = TextColor.Value
            End If

            Me.lblCount(Hour).Parent = Me
            Me.lblCount(Hour).BringToFront()
        End If
    End Sub

    Public Sub Initialise(ByVal Width As Integer, ByVal Height As Integer, ByVal Span As clPeriod, ByVal BlockMinutes As Integer)
        Dim PrevFont As Font = Nothing
        Dim BigFont As Font = Nothing
        Dim SmallFont As Font = Nothing
        Dim BlockMultiplier As Integer
        Dim LastBlock As Integer
        Dim i As Integer
        Dim j As Integer
        Dim Graphics As Graphics
        Dim lbl As Label
        Dim lblTemp As Label

        Me.miBlockMins = BlockMinutes
        Me.mBlocks = New clBlocks(Span, BlockMinutes, Width)

        Me.SetBounds(0, 0, Width, Height, BoundsSpecified.Size)

        ' Removes labels from an earlier call before new ones are made.
        Me.Controls.Clear()
        Me.HourCount = 0

        BigFont = New Font(Me.Font.FontFamily, LARGE_FONT_SIZE, FontStyle.Bold)
        SmallFont = New Font(Me.Font.FontFamily, SMALL_FONT_SIZE, FontStyle.Bold, GraphicsUnit.Point)
        PrevFont = Nothing

        ' Blocks per hour, e.g. 15-minute blocks give 4; CInt rounds the quotient when the block
        ' size does not divide 60.
        BlockMultiplier = CInt(60 / Me.miBlockMins)

        LastBlock = Me.mBlocks.Count - 1

        ' This pass only counts hours so the label array can be sized. A block counts when it
        ' starts on the hour and a full hour of blocks remains from it: with 10 blocks of 15
        ' minutes, an hour at block 6 fits (6 + 4 = 10) but one at block 8 does not.
        For i = 0 To LastBlock
            If ((Me.mBlocks(i).Span).StartTime).Minute = 0 Then
                If Not (i + BlockMultiplier > Me.mBlocks.Count) Then
                    If Me.FirstHour Is Nothing Then
                        Me.FirstHour = Me.mBlocks(i).Span.StartTime
                    End If

                    If Not (i + BlockMultiplier > Me.mBlocks.Count) Then
                        Me.HourCount += 1
                    End If
                End If
            End If
        Next i

        ' With no whole hour this gives an empty array, so SetStaffDuringHour ignores every hour.
        ReDim Me.lblCount(Me.HourCount - 1)

        j = 0

        LastBlock = Me.mBlocks.Count - 1

        For i = 0 To LastBlock
            ' Pending messages are handled here, so Resize can run before every label exists; it
            ' skips slots still Nothing.
            System.Windows.Forms.Application.DoEvents()

            If ((Me.mBlocks(i).Span).StartTime).Minute = 0 Then
                ' Same test as the counting pass, so j never passes the array's end.
                If Not (i + BlockMultiplier > Me.mBlocks.Count) Then
                    Me.lblCount(j) = New Label
                    lbl = Me.lblCount(j)
                    lblTemp = Me.lblCount(j)

                    lbl.Parent = Me
                    ' Each label covers a full hour of blocks and the strip's whole height.
                    lbl.SetBounds(Me.mBlocks(i).Left, 0, (BlockMultiplier * Me.mBlocks(i).Width), Me.Height)

                    lbl.BorderStyle = BorderStyle.None

                    'If ENABLE REBRAND THEN color background here.
                    If ENABLE_REBRAND AndAlso UseRebrandDarkMode() Then
                        lbl.BackColor = Color.Transparent
                        lbl.ForeColor = Color.White
                    Else
                        lbl.BackColor = Color.Transparent
                    End If

                    ' Only the first label measures text and the rest reuse its font; two spaces
                    ' in the control's font wider than the label switch to the small font.
                    If PrevFont Is Nothing Then
                        lbl.Font = BigFont
                        PrevFont = BigFont

                        Graphics = Drawing.Graphics.FromHwnd(lblTemp.Handle)

                        Try
                            Dim Size As SizeF

                            Size = (Graphics.MeasureString(Space(2), Me.Font))

                            If Size.Width > lbl.Width Then
                                lbl.Font = SmallFont
                                PrevFont = SmallFont
                            End If

                        Finally
                            If Graphics IsNot Nothing Then
                                Graphics.Dispose()
                            End If
                        End Try
                    Else
                        lbl.Font = PrevFont
                    End If

                    lbl.TextAlign = ContentAlignment.MiddleCenter

                    lbl.Visible = True
                    lbl.BringToFront()
                    lbl.Refresh()

                    lbl = Nothing
                    j = j + 1
                End If
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Rebuilds the blocks at the new width, moves each built label onto its hour and picks its
    ''' font again, here per label rather than once, then repaints at once.
    ''' </summary>
    Private Sub StaffStrip_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        Dim lbl As Label
        Dim i As Integer
        Dim j As Integer
        Dim LastBlock As Integer
        Dim Size As SizeF
        Dim Graphics As Graphics
        Dim BlockMultiplier As Integer

        If Me.lblCount IsNot Nothing Then
            Me.mBlocks = New clBlocks(Me.mSpan, Me.miBlockMins, Me.Width)
            BlockMultiplier = CInt(60 / Me.miBlockMins)
            j = 0

            LastBlock = Me.mBlocks.Count - 1

            For i = 0 To LastBlock
                If ((Me.mBlocks(i).Span).StartTime).Minute = 0 Then
                    ' Same test as in Initialise, so label j lines up with the j-th whole hour
                    ' here too.
                    ' A label Initialise has not built yet (its loop runs pending messages) is left
                    ' for Initialise to place.
                    If (i + BlockMultiplier <= Me.mBlocks.Count) AndAlso Me.lblCount(j) IsNot Nothing Then
                        lbl = Me.lblCount(j)

                        lbl.SetBounds(Me.mBlocks(i).Left, 0, (BlockMultiplier * Me.mBlocks(i).Width), Me.Height)
                        lbl.BringToFront()

                        Size = Drawing.Graphics.FromHwnd(lbl.Handle).MeasureString(Space(2), Me.Font)

                        If Size.Width <= lbl.Width Then
                            lbl.Font = New Font(Me.Font.FontFamily, LARGE_FONT_SIZE, FontStyle.Bold, GraphicsUnit.Point)
                        Else
                            lbl.Font = New Font(Me.Font.FontFamily, SMALL_FONT_SIZE, FontStyle.Bold, GraphicsUnit.Point)
                        End If

                        lbl = Nothing
                        j = j + 1
                    End If
                End If
            Next i
        End If

        ' Draws right away with a graphics object taken from the handle and disposed after use.
        Graphics = Drawing.Graphics.FromHwnd(Me.Handle)

        Try
            Repaint(Graphics)
        Finally
            If Graphics IsNot Nothing Then
                Graphics.Dispose()
            End If
        End Try
    End Sub

    Private Sub StaffStrip_Paint(sender As Object, e As PaintEventArgs) Handles MyBase.Paint
        Repaint(e.Graphics)
    End Sub

    ''' <summary>
    ''' Draws the grid: top, bottom and left edges, one line per whole hour after the start hour,
    ''' and a right edge at the last block.
    ''' </summary>
    Private Sub Repaint(e As Drawing.Graphics)
        Dim g As Drawing.Graphics
        Dim Last As Integer
        Dim i As clTime

        ' Nothing to draw until blocks exist.
        If Me.mBlocks Is Nothing Then Exit Sub

        g = e

        Last = Me.mBlocks(Me.mBlocks.Count - 1).Right

        g.DrawLine(New Pen(Color.FromArgb(232, 232, 232)), 0, 0, Last, 0)

        g.DrawLine(New Pen(Color.FromArgb(232, 232, 232)), 0, Me.Height - 1, Last, Me.Height - 1)

        g.DrawLine(New Pen(Color.FromArgb(232, 232, 232)), 0, 0, 0, Me.Height - 1)

        ' Starts at the first full hour after the span's start hour, so no hour line overlaps the
        ' left edge.
        i = New clTime(Me.mBlocks.StartTime.Hour + 1, 0)

        While (i < Me.mBlocks.EndTime)
            ' Each hour line is drawn one pixel left of the hour's start position.
            g.DrawLine(New Pen(Color.FromArgb(232, 232, 232)), (Me.mBlocks.StartTimePos(i) - 1), 0, (Me.mBlocks.StartTimePos(i) - 1), Me.Height - 1)
            i.Hour = i.Hour + 1
        End While

        g.DrawLine(New Pen(Color.FromArgb(232, 232, 232)), (Me.mBlocks(Me.mBlocks.Count - 1).Right), 0, (Me.mBlocks(Me.mBlocks.Count - 1).Right), Me.Height - 1)

    End Sub
End Class
End Namespace
