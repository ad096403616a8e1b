' Draws a horizontal band of hour labels above a shift's time blocks, in one of two layouts chosen
' by ControlHelpers.CaptureInProgress. In the label layout, Initialise adds an AutoSize Label for
' each whole-hour block plus one for a whole-hour end time, and Resize slides those labels to
' follow the rebuilt blocks. In the capture layout no labels are added; Initialise precomputes
' per-block flags and the Paint handler draws the background, hour texts and colours itself. Both
' layouts shade hours at or past 24 (the next day) and the public-holiday periods.
Imports AppSettings

Namespace WelroDex
Public Class TimeStrip
    ''' <summary>
    ''' Minutes per block, kept with mSpan so Resize can rebuild mBlocks for a new width.
    ''' </summary>
    Private miBlockMins As Integer
    Private mSpan As clPeriod
    ''' <summary>
    ''' Horizontal margin on each side: the control is this much wider than the block area at both
    ''' ends, and every block x position is shifted right by it.
    ''' </summary>
    Private miOverhangOverShift As Integer
    Private mBlocks As clBlocks
    ''' <summary>
    ''' Starts True so resize events raised during construction are skipped; the constructor clears
    ''' it only after Initialise has run.
    ''' </summary>
    Private mbIgnoreResize As Boolean = True
    Private mDayPHParts As New List(Of clPeriod)
    ''' <summary>
    ''' Pixel distance between the first two whole-hour blocks; the capture layout uses it as each
    ''' drawn hour cell's width and to choose a font size.
    ''' </summary>
    Private miHourWidthPixels As Integer = 0
    ''' <summary>
    ''' One entry per block except the last, filled only in the capture layout, so Paint reads them
    ''' with the same block index.
    ''' </summary>
    Private mbNewLookBlockIsPH As New List(Of Boolean)
    Private mbNewLookBlockIsPastMidnight As New List(Of Boolean)
    ''' <summary>
    ''' Point sizes for the capture-layout hour text; the large size is used when a three-letter
    ''' sample fits the hour width.
    ''' </summary>
    Private LARGE_FONT_SIZE As Single = 9.75
    Private SMALL_FONT_SIZE As Single = 7

    Public Sub New(ByVal OverhangOverShift As Integer, ByVal Width As Integer, ByVal Height As Integer, _
                   ByVal Span As clPeriod, ByVal BlockMinutes As Integer, ByVal DayPHParts As List(Of clPeriod))

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' The capture layout repaints the whole strip on each resize, so double buffering keeps
        ' that from flickering.
        DoubleBuffered = True

        ' The capture layout uses a bold font of the embedded family; otherwise the control keeps
        ' its existing Font.
        If ControlHelpers.CaptureInProgress Then
            Font = New Font(gCloudRosterFontName, LARGE_FONT_SIZE, FontStyle.Bold)
        End If

        miBlockMins = BlockMinutes
        mSpan = Clone(Span)
        miOverhangOverShift = OverhangOverShift
        ' Initialise runs while mbIgnoreResize is still True, so the resize its SetBounds raises
        ' does not try to move labels that are only created afterwards.
        Initialise(OverhangOverShift, Width, Height, Span, BlockMinutes, DayPHParts)

        'Specified size to initialise AUTOSIZE LABELs
        'Will need to resize it to fit the available hours
        mbIgnoreResize = False
    End Sub

    ''' <summary>
    ''' Copies only the text of Label children, in their fore colour and offset by x, y; label back
    ''' colours and anything drawn by the Paint handler are not included, and the capture layout
    ''' adds no labels.
    ''' </summary>
    Public Sub RenderTo(ByRef gr As Graphics, ByVal x As Integer, ByVal y As Integer)
        'Draw the time labels onto the given Graphics at x, y

        For Each oCtl As Control In Controls
            If TypeOf oCtl Is Label Then
                Using brLabel As New SolidBrush(oCtl.ForeColor)
                    gr.DrawString(oCtl.Text, oCtl.Font, brLabel, x + oCtl.Left, y + oCtl.Top)
                End Using
            End If
        Next
    End Sub

    Public Sub Initialise(ByVal OverhangOverShift As Integer, ByVal Width As Integer, ByVal Height As Integer, _
                          ByVal Span As clPeriod, ByVal BlockMinutes As Integer, ByVal DayPHParts As List(Of clPeriod))
        Dim i As Integer

        mDayPHParts = Clone(DayPHParts)
        mBlocks = New clBlocks(Span, BlockMinutes, Width)
        ' Needs mBlocks from the line above, since it measures between hour blocks.
        miHourWidthPixels = GetHourWidth()

        ' In the capture layout the resize raised by SetBounds would rebuild mBlocks from the
        ' stored fields and repaint, so it is suppressed to keep the blocks just built from Width.
        If ControlHelpers.CaptureInProgress Then
            mbIgnoreResize = True
        End If

        ' Control width is Width plus both overhangs, e.g. 480 and 10 give 500; Resize subtracts
        ' both overhangs to get 480 back for the blocks.
        SetBounds(0, 0, Width + OverhangOverShift * 2, Height, BoundsSpecified.Size)

        If ControlHelpers.CaptureInProgress Then
            mbIgnoreResize = False

            mbNewLookBlockIsPastMidnight = New List(Of Boolean)
            mbNewLookBlockIsPH = New List(Of Boolean)
            ' Stops before the last block, matching the Paint loop that reads these flags.
            For i = 0 To mBlocks.Count - 2
                ' Hours of 24 and above belong to the next day, e.g. a block starting at hour 25
                ' is 1am.
                If mBlocks(i).Span.StartTime.Hour >= 24 Then
                    mbNewLookBlockIsPastMidnight.Add(True)
                Else
                    mbNewLookBlockIsPastMidnight.Add(False)
                End If

                Dim bIsPHThisHour As Boolean = False
                ' The block is flagged as soon as any public-holiday period contains its start
                ' time.
                For p = 0 To mDayPHParts.Count - 1
                    If mDayPHParts(p).Contains(mBlocks(i).Span.StartTime, True) Then
                        bIsPHThisHour = True
                        Exit For
                    End If
                Next
                mbNewLookBlockIsPH.Add(bIsPHThisHour)
            Next
        Else
            'Add the Times at the left of each X00 Block as it starts
            'Add the Time at the far right as it ends
            Controls.Clear()
            Dim OverhangXOverShift As Integer = OverhangOverShift
            Dim sHourWidth As Integer = GetHourWidth()
            For i = 0 To mBlocks.Count - 1
                If mBlocks(i).Span.StartTime.Minute = 0 Then
                    ' Labels are named by block index so Resize can look each one up by the same
                    ' index, e.g. 30-minute blocks from 9:00 give lblTimeStrip0, lblTimeStrip2,
                    ' lblTimeStrip4.
                    CreateNewLabel("lblTimeStrip" & i, mBlocks(i).Span.StartTime, OverhangXOverShift + mBlocks(i).Left, sHourWidth)
                End If
            Next
            ' The last block's end gets an extra label at its right edge, but only when the span
            ' ends on a whole hour.
            Dim b As clBlocks.Block = mBlocks(mBlocks.Count - 1)
            If b.Span.EndTime.Minute = 0 Then
                CreateNewLabel("lblTimeStrip" & "ZE", b.Span.EndTime, OverhangXOverShift + b.Right, sHourWidth)
            End If
        End If
    End Sub

    Private Sub CreateNewLabel(ByVal Name As String, ByVal LabelTime As clTime, _
                               ByVal Left As Integer, ByVal BlockWidth As Integer)
        'Create a New Label for this X00 time

        Dim lblNew As New Label
        Dim bDayPHThisHour As Boolean

        lblNew.AutoSize = True

        ' Select Case takes the first matching case, so the order matters: -2 gives 10pm, 0 and 24
        ' give 12am, 12 and 36 give 12pm, 38 gives 2pm, 30 gives 6am, 15 gives 3pm, and 0 to 11
        ' stay am.
        Select Case LabelTime.Hour
            Case Is < 0
                lblNew.Text = (LabelTime.Hour + 12).ToString & If(ControlHelpers.CaptureInProgress, "pm", "pm")
            Case 0, 24
                lblNew.Text = If(ControlHelpers.CaptureInProgress, "12am", "12am")
            Case 12, 36
                lblNew.Text = If(ControlHelpers.CaptureInProgress, "12pm", "12pm")
            Case Is > 36
                lblNew.Text = (LabelTime.Hour - 36).ToString & If(ControlHelpers.CaptureInProgress, "pm", "pm")
            Case Is > 24
                lblNew.Text = (LabelTime.Hour - 24).ToString & If(ControlHelpers.CaptureInProgress, "am", "am")
            Case Is > 12
                lblNew.Text = (LabelTime.Hour - 12).ToString & If(ControlHelpers.CaptureInProgress, "pm", "pm")
            Case Else
                lblNew.Text = LabelTime.Hour.ToString & If(ControlHelpers.CaptureInProgress, "am", "am")
        End Select

        lblNew.Parent = Me
        lblNew.Name = Name
        ' Tag keeps the clTime this label shows.
        lblNew.Tag = LabelTime

        ' Capture layout puts the label's left edge at the block start and centres it vertically;
        ' the label layout centres it horizontally on the block boundary, e.g. a 40 pixel label at
        ' x 120 gets left 100.
        If ControlHelpers.CaptureInProgress Then
            'Centre the label vertically at the start of its block
            lblNew.SetBounds(Left, ((Me.Height - lblNew.Height) / 2), 0, 0, BoundsSpecified.Location)
            lblNew.TextAlign = ContentAlignment.MiddleCenter
            lblNew.Anchor = AnchorStyles.Top Or AnchorStyles.Left
        Else
            'Centre the label over the start of its block
            lblNew.SetBounds(Left - (lblNew.Width / 2), 0, 0, 0, BoundsSpecified.Location)
        End If

        If LabelTime.Hour >= 24 Then
            lblNew.BackColor = Color.Black
            lblNew.ForeColor = Color.Yellow
        End If

        ' Checked after the next-day colours, so a label that is both next-day and public holiday
        ' ends up maroon and white.
        bDayPHThisHour = False
        For n As Integer = 0 To mDayPHParts.Count - 1
            If mDayPHParts(n).Contains(LabelTime, True) Then
                bDayPHThisHour = True
                Exit For
            End If
        Next
        If bDayPHThisHour = True Then
            lblNew.BackColor = Color.Maroon
            lblNew.ForeColor = Color.White
        End If

        lblNew.Visible = True
    End Sub

    ''' <summary>
    ''' Fills go in order background, next-day shading, holiday shading, each over the last; the
    ''' label layout stops after the holiday shading because its times are Label controls.
    ''' </summary>
    Private Sub TimeStrip_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        '======================================================================================
        'New Look draw the whole timestrip inc blocks and times
        '======================================================================================

        Dim x1 As Integer
        Dim x2 As Integer
        Dim rectExtent As Rectangle
        Dim maxpos As Integer
        Dim partInd As Integer
        Dim startPos As Integer
        Dim endPos As Integer
        Dim fontTimeStrip As Font
        Dim RectWidth As Integer
        Dim sizefLabelText As SizeF
        Dim rectOfBlock As RectangleF
        Dim sfNoWrap As StringFormat
        Dim daporpmColor As Color
        Dim bthisBlockIsPH As Boolean
        Dim rectBackgnd As Rectangle

        'New Look 24 hour time band background
        '=====================================
        If ControlHelpers.CaptureInProgress Then
            ' Background runs from 0 to one pixel past the last block's right edge, without adding
            ' the overhang.
            rectBackgnd = New Rectangle(0, 0, mBlocks(mBlocks.Count - 1).Right + 1, Height)
            Using brBackgnd As New SolidBrush(Color.FromArgb(255, 232, 232, 232))
                e.Graphics.FillRectangle(brBackgnd, rectBackgnd)
            End Using
        End If

        'Shade the part of the shift past midnight
        '=========================================
        If mBlocks.EndTime.Hour >= 24 Then
            ' Shading runs from the 24:00 position to the span's end position, both offset by the
            ' overhang.
            x1 = mBlocks.StartTimePos(New clTime(24, 0)) + miOverhangOverShift
            x2 = mBlocks.StartTimePos(mBlocks.EndTime) + miOverhangOverShift
            rectExtent = New Rectangle(x1, 0, x2 - x1, Height)

            If ControlHelpers.CaptureInProgress AndAlso UseRebrandDarkMode() Then
                Using brExtent As New SolidBrush(Color.FromArgb(180, 180, 180))
                    e.Graphics.FillRectangle(brExtent, rectExtent)
                End Using
            Else
                e.Graphics.FillRectangle(Brushes.Black, rectExtent)
            End If
        End If

        'Shade the Public Holiday parts of the day
        '=========================================
        maxpos = mDayPHParts.Count - 1
        ' Holiday periods are drawn after the next-day shading, so where they overlap maroon
        ' shows.
        For partInd = 0 To maxpos
            startPos = mBlocks.StartTimePos(mDayPHParts(partInd).StartTime) + miOverhangOverShift
            endPos = mBlocks.StartTimePos(mDayPHParts(partInd).EndTime) + miOverhangOverShift

            Dim rectPH As New Rectangle(startPos, 0, endPos - startPos, Height)
            e.Graphics.FillRectangle(Brushes.Maroon, rectPH)
        Next

        If Not ControlHelpers.CaptureInProgress Then
            Exit Sub
        End If

        'Pick the font size that fits the hour width
        '============================================
        sizefLabelText = e.Graphics.MeasureString("XYZ", Font)
        ' A bold three-letter sample in the current font is compared with the hour width, e.g. a
        ' 25 pixel sample against 20 pixel hours selects the small font.
        If sizefLabelText.Width <= miHourWidthPixels Then
            fontTimeStrip = New Font(Font.FontFamily, LARGE_FONT_SIZE, FontStyle.Bold, GraphicsUnit.Point)
        Else
            fontTimeStrip = New Font(Font.FontFamily, SMALL_FONT_SIZE, FontStyle.Bold, GraphicsUnit.Point)
        End If

        'Work Out the Y values
        '======================
        sizefLabelText = e.Graphics.MeasureString("XYZ", fontTimeStrip)
        ' The sample height becomes the height of a text band centred vertically in the strip.
        RectWidth = sizefLabelText.Height
        sfNoWrap = New StringFormat(StringFormatFlags.NoWrap)

        ' Stops before the last block because the flag lists have one entry fewer than mBlocks.
        For i As Integer = 0 To mBlocks.Count - 2
            If mBlocks(i).Span.StartTime.Minute = 0 Then

                'Draw the TIME over the X00 Block
                '================================
                rectOfBlock = New RectangleF(miOverhangOverShift + mBlocks(i).Left, 0, miHourWidthPixels, Height)

                'Only colour a PH block if PH carries on past the next hour
                bthisBlockIsPH = True
                ' The check looks two blocks ahead; with 30-minute blocks that is the next hour,
                ' so if 10:00 is holiday but 11:00 is not, the 10:00 cell is not filled maroon and
                ' falls to the next-day or plain branch. When two blocks ahead is past the list,
                ' it stays coloured.
                If ControlHelpers.CaptureInProgress AndAlso mbNewLookBlockIsPH(i) Then
                    If i + 2 <= mbNewLookBlockIsPH.Count - 1 AndAlso Not mbNewLookBlockIsPH(i + 2) Then
                        bthisBlockIsPH = False
                    End If
                End If

                If mbNewLookBlockIsPH(i) AndAlso bthisBlockIsPH Then
                    daporpmColor = Color.White
                    e.Graphics.FillRectangle(Brushes.Maroon, rectOfBlock)
                ElseIf mbNewLookBlockIsPastMidnight(i) Then
                    If ControlHelpers.CaptureInProgress AndAlso UseRebrandDarkMode() Then
                        Using brBlock As New SolidBrush(Color.FromArgb(180, 180, 180))
                            e.Graphics.FillRectangle(brBlock, rectOfBlock)
                        End Using
                        daporpmColor = Color.White
                    Else
                        daporpmColor = Color.Yellow
                        e.Graphics.FillRectangle(Brushes.Black, rectOfBlock)
                    End If
                Else
                    daporpmColor = Color.Black
                End If

                ' The text band is centred vertically, e.g. strip height 30 and text height 14
                ' give y 8.
                rectOfBlock = New RectangleF(rectOfBlock.X, (rectOfBlock.Height - RectWidth) / 2, rectOfBlock.Width, RectWidth)

                Using brText As New SolidBrush(daporpmColor)
                    e.Graphics.DrawString(GetNewLookTimeStringAndColours(mBlocks(i).Span.StartTime), fontTimeStrip, brText, rectOfBlock, sfNoWrap)
                End Using
            End If
        Next
        sfNoWrap.Dispose()
        fontTimeStrip.Dispose()
    End Sub

    Private Function GetNewLookTimeStringAndColours(ByVal FromTime As clTime) As String
        Dim iHour As Integer
        Dim aText As String

        ' Same hour-to-text mapping and case order as the Label text in CreateNewLabel.
        Select Case FromTime.Hour
            Case Is < 0
                iHour = FromTime.Hour + 12
                aText = iHour.ToString & "pm"
            Case 0, 24
                aText = "12am"
            Case 12, 36
                aText = "12pm"
            Case Is > 36
                iHour = FromTime.Hour - 36
                aText = iHour.ToString & "pm"
            Case Is > 24
                iHour = FromTime.Hour - 24
                aText = iHour.ToString & "am"
            Case Is > 12
                iHour = FromTime.Hour - 12
                aText = iHour.ToString & "pm"
            Case Else
                iHour = FromTime.Hour
                aText = iHour.ToString & "am"
        End Select

        Return aText
    End Function

    ''' <summary>
    ''' Rebuilds mBlocks from the span, block length and overhang stored by the constructor, using
    ''' the new width minus both overhangs.
    ''' </summary>
    Private Sub TimeStrip_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Dim i As Integer

        If ControlHelpers.CaptureInProgress Then
            If mbIgnoreResize = True Then
                Return
            End If

            ' Capture layout only rebuilds blocks, re-measures the hour width and repaints.
            mBlocks = New clBlocks(mSpan, miBlockMins, Width - miOverhangOverShift * 2)
            miHourWidthPixels = GetHourWidth()
            Refresh()
            Exit Sub
        End If

        If mbIgnoreResize = True Then
            Return
        End If

        mBlocks = New clBlocks(mSpan, miBlockMins, Width - miOverhangOverShift * 2)

        'Move each X00 Label over the start of its Block
        For i = 0 To mBlocks.Count - 1
            If mBlocks(i).Span.StartTime.Minute = 0 Then
                If Not ControlHelpers.CaptureInProgress OrElse i <> mBlocks.Count - 1 Then
                    Controls("lblTimeStrip" & i).Left = miOverhangOverShift + mBlocks(i).Left - If(ControlHelpers.CaptureInProgress, 0, Controls("lblTimeStrip" & i).Width / 2)
                End If
            End If
        Next

        Dim b As clBlocks.Block = mBlocks(mBlocks.Count - 1)
        If b.Span.EndTime.Minute = 0 Then
            ' The end label is recentred on the last block's new right edge.
            Controls("lblTimeStrip" & "ZE").Left = miOverhangOverShift + b.Right - Controls("lblTimeStrip" & "ZE").Width / 2
        End If
    End Sub


    ''' <summary>
    ''' Returns the left-edge distance between the first two whole-hour blocks, e.g. 15-minute
    ''' blocks of 20 pixels give 80 (block 0 at 0, block 4 at 80).
    ''' </summary>
    Private Function GetHourWidth() As Integer
        Dim HourWidth As Integer = 0
        Dim StartHour100Pos As Integer = -1

        For i As Integer = 0 To mBlocks.Count - 1
            If mBlocks(i).Span.StartTime.Minute = 0 Then
                If StartHour100Pos = -1 Then
                    StartHour100Pos = mBlocks(i).Left
                Else
                    Return mBlocks(i).Left - StartHour100Pos
                End If
            End If
        Next

        ' Reached with fewer than two whole-hour blocks, giving 0, so the capture layout then
        ' always picks the small font.
        Return HourWidth
    End Function

    ' The font family of the branded (capture) layout, which the program embeds.
    Private Const gCloudRosterFontName As String = "Montserrat"
End Class
End Namespace
