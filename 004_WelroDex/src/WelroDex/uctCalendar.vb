Imports System.ComponentModel

Namespace WelroDex
''' <summary>
''' Calendar able to be placed on screen. Draws the days as a grid, with public holidays, weekends, month changes and staff on leave.
''' </summary>
''' <remarks></remarks>
Public Class uctCalendar

    ''' <summary>Whether to use the new look colors for the calendar</summary>
    ''' <value>If set, will change the control to the new look color scheme. Else, we will do it the old way</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property UseNewLook() As Boolean
        Get
            Return _UseNewLook
        End Get
        Set(ByVal value As Boolean)
            _UseNewLook = value

            ' SetColours must run first, because SetButtonPositions reads _UseNewLook and the
            ' button visibility it sets.
            SetColours()

            SetButtonPositions(Me, New EventArgs())

            Me.Refresh()
        End Set
    End Property

    Dim _UseNewLook As Boolean

    ''' <summary>
    ''' Sets the colours, offsets and fonts of the control, based on whether we are using the New Look or not.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetColours()
        Dim NewFont As Font

        ' Grid offsets
        miGridLeft = If(_UseNewLook, 0, 15)
        miGridTop = If(_UseNewLook, 24, 43)
        ' Leaves room for the 32 px buttons placed at Width - 36 in the old look.
        miGridRightMargin = If(_UseNewLook, 0, 55)
        ' GridHeight = Height - offset. In the new look the grid reaches the bottom edge; in the
        ' old look it stops 3 px short. For example, a height of 353 gives a 307 px grid ending at
        ' 350.
        miGridHeightOffset = If(_UseNewLook, 24, 46)

        ' Colours
        mGridPen = If(_UseNewLook, Pens.White, Pens.Black)
        mHighlightColour = If(_UseNewLook, NewLook.Colours.modNewLookColours.SELECTED_ROW, SystemColors.Highlight)
        mOnLeaveBrush = Brushes.DarkSlateBlue
        mPubHolBrush = Brushes.DarkRed
        mHighlightDateBrush = New SolidBrush(mHighlightColour)
        mCellBrush = If(_UseNewLook, New SolidBrush(NewLook.Colours.modNewLookColours.GRID_LINE), Brushes.White)
        mWeekendBrush = If(_UseNewLook, New SolidBrush(NewLook.Colours.modNewLookColours.GRID_LINE), Brushes.LightBlue)
        mWeekendAltBrush = If(_UseNewLook, New SolidBrush(NewLook.Colours.modNewLookColours.GRID_LINE), Brushes.DarkGray)
        mAltMonthBrush = If(_UseNewLook, New SolidBrush(NewLook.Colours.modNewLookColours.GRID_LINE), Brushes.LightGray)
        mTodayColour = If(_UseNewLook, Color.Black, Color.Red)
        mDrawMonthLines = Not _UseNewLook
        mButtonBottomColour = If(_UseNewLook, NewLook.Colours.modNewLookColours.BUTTON_BLUE, Color.Black)

        If _UseNewLook Then
            Me.BackColor = Color.White
            Me.Font = New Font(Me.Font, FontStyle.Bold)
            NewFont = Me.Font
            AppSettings.ControlHelpers.EnsureMontserratFont(NewFont)
            Me.Font = NewFont
        Else
            ' An unparented control keeps its current BackColor.
            If Me.Parent IsNot Nothing Then
                Me.BackColor = Me.Parent.BackColor
            End If
            Me.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular)
        End If

        ' Year Label
        lblYear.Visible = Not _UseNewLook

        ' Buttons
        Me._btnDownLarge.Visible = Not _UseNewLook
        _btnDownSmall.Visible = Not _UseNewLook
        Me._btnUpLarge.Visible = Not _UseNewLook
        _btnUpSmall.Visible = Not _UseNewLook
    End Sub


    ''' <summary>Event thrown when the start date is changed (by either the control, or the user).</summary>
    ''' <param name="NewDate">The new start date for the date change.</param>
    ''' <remarks></remarks>
    Public Event _StartDateChanged(ByVal NewDate As Date, ByVal NoDaysDisplayed As Boolean, ByRef outStaffOnLeaveEachDay() As Integer)

    ''' <summary>Stores how many staff are on leave on each day. This allows it to be passed in along with the change date, including the Year Change preview</summary>
    Dim _CountOfOnLeave() As Integer

    ''' <summary>Stores the staff names on leave on each day. This allows it to be passed in along with the change date, including the Year Change preview</summary>
    Dim _StaffOnLeaveNames As List(Of String)()

    ''' <summary>Dates to be shown highlighted on the calendar</summary>
    Public HighlightDates As List(Of DateTime)


    ''' <summary>A list of staff names on leave on each day, displayed on the mouseover</summary>
    ''' <remarks></remarks>
    Public Sub _setStaffNamesOnLeave(ByVal StaffList() As List(Of String))
        ' Stored by reference and indexed by the day offset from _StartDate. Later changes to the
        ' caller's lists show on the next paint.
        _StaffOnLeaveNames = StaffList

        Me.Refresh()
    End Sub


    ''' <summary>How many staff are on leave each day. Used to determine the fill of the on leave area of each day.</summary>
    ''' <remarks></remarks>
    Public Sub _SetCountOfOnLeave(ByVal Counts() As Integer)
        ' Stored by reference, with the same indexing as the names.
        _CountOfOnLeave = Counts
        Me.Refresh()
    End Sub

    Dim mDaysAcross As Integer
    ''' <summary>
    ''' The number of days to span across
    ''' </summary>
    ''' <value>Number of days to span across (ie number of columns to be displayed)</value>
    ''' <remarks></remarks>
    Public Property _DaysAcross() As Integer
        Get
            Return mDaysAcross
        End Get
        Set(ByVal value As Integer)
            mDaysAcross = value
            Me.Refresh()
        End Set
    End Property


    Dim mDaysDown As Integer
    ''' <summary>
    ''' The amount of days down
    ''' </summary>
    ''' <value>The number of rows down</value>
    ''' <remarks></remarks>
    Public Property _DaysDown() As Integer
        Get
            Return mDaysDown
        End Get
        Set(ByVal value As Integer)
            mDaysDown = value
            Me.Refresh()
        End Set
    End Property

    Dim mStartDate As Date
    ''' <summary>
    ''' The date from which we draw the calendar dates from
    ''' </summary>
    ''' <value>The date to start at</value>
    ''' <remarks>It is the first day to be drawn on screen, starting at the upper left</remarks>
    Public Property _StartDate() As Date
        Get
            Return mStartDate
        End Get
        Set(ByVal value As Date)
            mStartDate = value

            Dim TheYear As Integer

            ' Date of the last visible cell. For example, 7 across by 5 down ends 34 days after
            ' the start. Set _DaysAcross and _DaysDown before _StartDate, because their setters
            ' neither update the year label nor raise _StartDateChanged.
            Dim EndDate As Date = mStartDate.AddDays(mDaysAcross * mDaysDown - 1)

            TheYear = EndDate.Year

            ' Show the year, or both years when the view crosses a year change
            lblYear.Text = CStr(mStartDate.Year) & If(TheYear = mStartDate.Year, "", StringTable.StringTable.GetMessageText(17368) & CStr(TheYear))

            ' The counts array goes to handlers ByRef, so a handler can replace _CountOfOnLeave
            ' before the Refresh below paints it. The second argument is True whenever the grid
            ' has at least one cell.
            RaiseEvent _StartDateChanged(mStartDate, mDaysAcross * mDaysDown <> 0, _CountOfOnLeave)

            Refresh()
        End Set
    End Property

    Dim mDateFormat As String
    ''' <summary>The format used to display the dates in each cell</summary>
    ''' <remarks></remarks>
    Public Property DateFormat() As String
        Get
            Return mDateFormat
        End Get
        Set(ByVal value As String)
            mDateFormat = value
            Me.Refresh()
        End Set
    End Property

    ''' <summary>Public holidays, able to be returned and set. The value set is stored as a copy.</summary>
    ''' <remarks></remarks>
    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property _PubHols() As List(Of clPubHols.Entry)
        Get
            Return _HOL
        End Get
        Set(ByVal value As List(Of clPubHols.Entry))
            _HOL = _comodMain.Clone(value)
        End Set
    End Property

    Dim _HOL As List(Of clPubHols.Entry)

#Region "Control Drawing"

    ''' <summary>Left edge of the grid</summary>
    Dim miGridLeft As Integer

    ''' <summary>Top edge of the grid</summary>
    Dim miGridTop As Integer

    ''' <summary>Space left at the right of the grid (for the buttons)</summary>
    Dim miGridRightMargin As Integer

    ''' <summary>Space taken from the height of the control for the grid</summary>
    Dim miGridHeightOffset As Integer

    Dim mGridPen As Pen

    Dim mHighlightColour As Color

    Dim mOnLeaveBrush As Brush

    Dim mPubHolBrush As Brush

    Dim mHighlightDateBrush As Brush

    Dim mCellBrush As Brush

    Dim mWeekendBrush As Brush

    Dim mWeekendAltBrush As Brush

    Dim mAltMonthBrush As Brush

    Dim mTodayColour As Color

    Dim mDrawMonthLines As Boolean

    Dim mButtonBottomColour As Color

    ''' <summary>Starting point of the drag</summary>
    Private miDragBeginPoint As Point

    ''' <summary>Ending point of the drag</summary>
    Private miDragEndPoint As Point

    ''' <summary>Event raised when a range of dates has been selected by dragging.</summary>
    ''' <remarks></remarks>
    Public Event _DateRangeSelected(ByVal StartDate As Date, ByVal EndDate As Date)

    ''' <summary>
    ''' Timer used while dragging, to follow the mouse and scroll the calendar
    ''' </summary>
    ''' <remarks></remarks>
    Private timer_Auto_Scroll As Timer

    Private mboolIsMouseDown As Boolean

    ''' <summary>Start date when the drag began</summary>
    Private mDragStartDate As Date

    Private meEvent As EventHandler

    ''' <summary>
    ''' Starts a drag selection at the clicked day.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub mouse_down(ByVal sender As Object, ByVal e As MouseEventArgs)
        Try
            If e.Button = System.Windows.Forms.MouseButtons.Left Then

                Dim pt As Point = HitTest(e.X, e.Y)

                ' Clicks outside a cell do not start a drag.
                If pt.X = -1 Then Exit Sub

                miDragBeginPoint = _comodMain.Clone(pt)

                miDragEndPoint = _comodMain.Clone(miDragBeginPoint)

                mboolIsMouseDown = True

                mDragStartDate = mStartDate

                ' Any earlier timer is stopped and its handler removed, so only one timer drives
                ' the drag.
                If Me.timer_Auto_Scroll IsNot Nothing Then
                    timer_Auto_Scroll.Stop()

                    Try
                        RemoveHandler timer_Auto_Scroll.Tick, meEvent
                    Catch ex As Exception

                    End Try

                    Me.timer_Auto_Scroll = Nothing
                End If

                Me.timer_Auto_Scroll = New Timer
                timer_Auto_Scroll.Interval = 200
                AddHandler timer_Auto_Scroll.Tick, meEvent
                timer_Auto_Scroll.Start()

                ' Draws straight away so the first cell shows as selected without waiting for a
                ' paint.
                DrawCalendarNow()
            End If

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>Draws the calendar onto the control.</summary>
    ''' <remarks></remarks>
    Private Sub on_paint(ByVal sender As Object, ByVal e As PaintEventArgs)
        Try
            _DrawCalendar(e.Graphics)
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>While dragging, follows the mouse and scrolls the calendar when above or below the grid. When the mouse is released, the selected range is raised.</summary>
    ''' <remarks></remarks>
    Private Sub DragTimerTick()
        ' Static locals keep their counts between ticks, separately for each control instance.
        Static ScrollUpTicks As Integer
        Static ScrollDownTicks As Integer

        ' Polls the button state instead of waiting for MouseUp, so a release anywhere on screen
        ' ends the drag. It is noticed up to one tick late.
        If (Control.MouseButtons And System.Windows.Forms.MouseButtons.Left) <> System.Windows.Forms.MouseButtons.None Then

            Dim MousePoint As Point = Me.PointToClient(Control.MousePosition)

            Dim GridHeight As Integer = Me.Height - miGridHeightOffset

            If MousePoint.Y < miGridTop Then
                ' Above the grid - scroll back a row
                Dim NewColumn As Integer = ColumnFromX(MousePoint.X, MousePoint.Y)

                ScrollDownTicks = 0
                ScrollUpTicks += 1

                ' Scrolls only on every third tick outside the grid. With the 200 ms interval,
                ' that is one row per 600 ms. Moving back into the grid or to the other edge
                ' resets the counts.
                If ScrollUpTicks <= 2 Then Exit Sub

                ScrollUpTicks = 0

                ' Changes the field, not _StartDate, so no _StartDateChanged event is raised and
                ' lblYear keeps its text while dragging.
                mStartDate = mStartDate.AddDays(-mDaysAcross)

                miDragEndPoint.X = NewColumn

                ' When the drag end is below the begin, it follows the grid up one row. Otherwise
                ' it stays pinned to the top row, which now holds an earlier date.
                If miDragEndPoint.Y > miDragBeginPoint.Y Then
                    miDragEndPoint.Y -= 1
                Else
                    miDragEndPoint.Y = 0
                End If

                ' The grid moved down a row, so the begin point moves down a row to stay on the
                ' same date. The begin row may leave 0 to mDaysDown - 1. The date arithmetic on
                ' release is linear, so off-grid rows still give the right dates.
                miDragBeginPoint.Y += 1

                DrawCalendarNow()

            ElseIf MousePoint.Y >= miGridTop + GridHeight - 1 Then
                ' Below the grid - scroll forward a row
                Dim NewColumn As Integer = ColumnFromX(MousePoint.X, MousePoint.Y)

                ScrollUpTicks = 0
                ScrollDownTicks += 1

                If ScrollDownTicks <= 2 Then Exit Sub

                ScrollDownTicks = 0

                mStartDate = mStartDate.AddDays(mDaysAcross)

                miDragEndPoint.X = NewColumn

                ' Mirror of the scroll-up case. The end either follows the grid or is pinned to
                ' the bottom row.
                If miDragEndPoint.Y < miDragBeginPoint.Y Then
                    miDragEndPoint.Y += 1
                Else
                    miDragEndPoint.Y = mDaysDown - 1
                End If

                miDragBeginPoint.Y -= 1

                DrawCalendarNow()

            Else
                Dim HitPoint As Point = HitTest(MousePoint.X, MousePoint.Y)

                If HitPoint.X = -1 Then Exit Sub

                ScrollUpTicks = 0
                ScrollDownTicks = 0

                Dim NewEndPoint As Point = HitTest(MousePoint.X, MousePoint.Y)

                ' Redraws only when the hovered cell changes, which avoids repainting on every
                ' tick.
                If miDragEndPoint.X <> NewEndPoint.X OrElse miDragEndPoint.Y <> NewEndPoint.Y Then
                    miDragEndPoint = _comodMain.Clone(NewEndPoint)
                    DrawCalendarNow()
                End If
            End If

        Else
            ' Mouse released - finish the drag
            If timer_Auto_Scroll IsNot Nothing Then
                timer_Auto_Scroll.Stop()

                Try
                    RemoveHandler timer_Auto_Scroll.Tick, meEvent
                Catch ex As Exception

                End Try

                timer_Auto_Scroll = Nothing
            End If

            ' Cleared before the redraw, so IsInSelection returns False and the highlight
            ' disappears.
            mboolIsMouseDown = False

            Dim StartPoint As Point
            Dim EndPoint As Point

            GetOrderedDragPoints(StartPoint, EndPoint)

            ' Cell offset is row * across + column. For example, with 7 across, cell (3, 2) is 17
            ' days after mStartDate.
            Dim StartDate As Date = mStartDate.AddDays(StartPoint.Y * mDaysAcross + StartPoint.X)
            Dim EndDate As Date = mStartDate.AddDays(EndPoint.Y * mDaysAcross + EndPoint.X)

            ' Scrolling during the drag changed only the field, so the new start is applied now.
            If mStartDate <> mDragStartDate Then
                _StartDate = mStartDate
            End If

            RaiseEvent _DateRangeSelected(StartDate, EndDate)

            DrawCalendarNow()
        End If
    End Sub

#End Region


    ''' <summary>Draws the calendar at once, on a graphics object released afterwards.</summary>
    Private Sub DrawCalendarNow()
        Using g As Graphics = Me.CreateGraphics()
            _DrawCalendar(g)
        End Using
    End Sub

    ''' <summary>Draws the calendar: the grid, the day names, the cell colours, the staff on leave, the dates and the month change lines.</summary>
    ''' <remarks></remarks>
    Private Sub _DrawCalendar(ByVal PageGraphics As Graphics)
        Dim gr As Graphics = PageGraphics

        Dim GridWidth As Integer = Me.Width - miGridRightMargin
        Dim GridHeight As Integer = Me.Height - miGridHeightOffset

        gr.DrawRectangle(mGridPen, miGridLeft, miGridTop, GridWidth - 1, GridHeight - 1)

        ' Vertical grid lines
        Dim CellWidth As Single = CSng((GridWidth - 1) / mDaysAcross)

        For Col As Integer = 1 To mDaysAcross - 1
            gr.DrawLine(mGridPen, CInt(miGridLeft + Col * CellWidth), miGridTop + 1, CInt(miGridLeft + Col * CellWidth), miGridTop + GridHeight - 2)
        Next

        ' Horizontal grid lines
        Dim CellHeight As Single = CSng((GridHeight - 1) / mDaysDown)

        For Row As Integer = 1 To mDaysDown - 1
            gr.DrawLine(mGridPen, miGridLeft + 1, CInt(miGridTop + Row * CellHeight), miGridLeft + GridWidth - 2, CInt(miGridTop + Row * CellHeight))
        Next

        Dim EvenMonth As Boolean = False

        Dim DayNameBrush As New SolidBrush(lblYear.ForeColor)
        Dim SundayNameBrush As New SolidBrush(mButtonBottomColour)

        Dim DayNameFont As Font
        If _UseNewLook Then
            DayNameFont = New Font(Me.Font.FontFamily, 10, FontStyle.Bold)
        Else
            DayNameFont = New Font(StringTable.StringTable.GetMessageText(35834), 10)
        End If

        For Row As Integer = 0 To mDaysDown - 1
            For Col As Integer = 0 To mDaysAcross - 1

                Dim DayIndex As Integer = Row * mDaysAcross + Col
                Dim CurrentDate As Date = mStartDate.AddDays(DayIndex)

                ' Alternating month parity shades every other month, so adjacent months differ.
                EvenMonth = CurrentDate.Month Mod 2 = 0

                Dim CellLeft As Integer = CInt(miGridLeft + Col * CellWidth)
                Dim CellTop As Integer = CInt(miGridTop + Row * CellHeight)
                Dim CellRight As Integer = CInt(miGridLeft + (Col + 1) * CellWidth)
                Dim CellBottom As Integer = CInt(miGridTop + (Row + 1) * CellHeight)
                Dim CellW As Integer = CellRight - CellLeft
                Dim CellH As Integer = CellBottom - CellTop

                Dim IsHoliday As Boolean = IsPublicHoliday(CurrentDate)

                Dim CellBrush As Brush = mCellBrush

                ' Day names above the first row, when whole weeks are shown
                If mDaysAcross Mod 7 = 0 Then
                    ' Header names come from the first row's dates and are drawn 20 px above the
                    ' grid. That space is why miGridTop is at least 24.
                    If Row = 0 And Col < mDaysAcross Then
                        Dim HeaderDay As DayOfWeek = mStartDate.AddDays(Col).DayOfWeek
                        Dim HeaderBrush As SolidBrush

                        If HeaderDay = DayOfWeek.Sunday Then
                            HeaderBrush = SundayNameBrush
                        Else
                            HeaderBrush = DayNameBrush
                        End If

                        Try
                            gr.DrawString(HeaderDay.ToString().Substring(0, 3), DayNameFont, HeaderBrush, New Point(CellLeft, miGridTop - 20))
                        Catch ex As Exception

                        End Try
                    End If
                End If

                ' Cell colour
                If IsHoliday Then
                    CellBrush = mPubHolBrush
                ElseIf EvenMonth Then
                    If CurrentDate.DayOfWeek = DayOfWeek.Sunday OrElse CurrentDate.DayOfWeek = DayOfWeek.Saturday Then
                        CellBrush = mWeekendAltBrush
                    Else
                        CellBrush = mAltMonthBrush
                    End If
                Else
                    If CurrentDate.DayOfWeek = DayOfWeek.Sunday OrElse CurrentDate.DayOfWeek = DayOfWeek.Saturday Then
                        CellBrush = mWeekendBrush
                    End If
                End If

                If HighlightDates IsNot Nothing Then
                    ' DateTime equality includes the time of day, so only values with the same
                    ' time as the cell dates match.
                    If HighlightDates.Contains(CurrentDate) Then
                        CellBrush = mHighlightDateBrush
                    End If
                End If

                If IsInSelection(Col, Row) Then
                    CellBrush = mHighlightDateBrush
                End If

                gr.FillRectangle(CellBrush, CellLeft + 1, CellTop + 1, CellW - 1, CellH - 1)

                ' Staff on leave
                If _CountOfOnLeave IsNot Nothing Then
                    ' Indexed by the offset from _StartDate. A shorter array leaves later cells
                    ' without a leave band. The band starts 20 px down to leave room for the date
                    ' text.
                    If _CountOfOnLeave.Length > DayIndex Then
                        If _CountOfOnLeave(DayIndex) > 0 Then
                            Dim OnLeaveRect As New Rectangle(CellLeft + 1, CellTop + 20, CellW - 1, CellH - 20)
                            gr.FillRectangle(mOnLeaveBrush, OnLeaveRect)
                            ' _StaffOnLeaveNames is indexed with the same offset here. It must be
                            ' set and at least as long as the counts wherever a count is positive.
                            DrawSmallWhiteGrid(PageGraphics, DayIndex, OnLeaveRect)
                        End If
                    End If
                End If

                ' Date text
                Dim DateText As String = Format(CurrentDate, mDateFormat)
                Dim DateFont As Font = Me.Font

                ' In the old look, the first of each month shows the month name instead of the
                ' date.
                If CurrentDate.Day = 1 AndAlso Not _UseNewLook Then
                    DateText = StringTable.StringTable.GetMessageText(305802) & MonthName(CurrentDate.Month, True)
                    DateFont = New Font(Me.Font, FontStyle.Bold)
                End If

                Dim TextOffset As Integer = 3

                ' Without whole weeks there are no header names, so two letters of the day name
                ' are appended and the text moves 2 px left.
                If mDaysAcross Mod 7 <> 0 Then
                    DateText = DateText & "" & CurrentDate.DayOfWeek.ToString().Substring(0, 2)
                    TextOffset = TextOffset - 2
                End If

                ' Compared as short date strings, so the time of day is ignored.
                If CurrentDate.ToShortDateString() = Now.ToShortDateString() Then
                    Using TodayFont As New Font(Me.Font, FontStyle.Bold), TodayBrush As New SolidBrush(If(IsHoliday, Color.White, mTodayColour))
                        gr.DrawString(DateText, TodayFont, TodayBrush, CellLeft + TextOffset, CellTop + 3)
                    End Using
                Else
                    Using TextBrush As New SolidBrush(If(IsHoliday, Color.White, Color.Black))
                        gr.DrawString(DateText, DateFont, TextBrush, CellLeft + TextOffset, CellTop + 3)
                    End Using
                End If

                If DateFont IsNot Me.Font Then
                    DateFont.Dispose()
                End If

            Next
        Next

        ' Lines where the month changes
        If mDrawMonthLines Then
            Dim MonthPen As New Pen(Brushes.Black, 3)
            For Row As Integer = 0 To mDaysDown - 1
                For Col As Integer = 0 To mDaysAcross - 1
                    Dim CellDate As Date = mStartDate.AddDays(Row * mDaysAcross + Col)
                    Dim LineX As Integer = CInt(miGridLeft + Col * CellWidth)
                    Dim LineY As Integer = CInt(miGridTop + Row * CellHeight)

                    ' Thick line on the top edge when the cell above is in another month. It is
                    ' drawn after all the cells so the fills do not cover it.
                    If IsDifferentMonth(CellDate, Col, Row - 1) Then
                        gr.DrawLine(MonthPen, LineX, LineY, LineX + CellWidth, LineY)
                    End If

                    ' Same rule for the cell to the left, on the left edge.
                    If IsDifferentMonth(CellDate, Col - 1, Row) Then
                        gr.DrawLine(MonthPen, LineX, LineY - 1, LineX, LineY + CellHeight + 1)
                    End If
                Next
            Next
            MonthPen.Dispose()
        End If

        DayNameBrush.Dispose()
        SundayNameBrush.Dispose()
        DayNameFont.Dispose()

        gr = Nothing

        ' The grid is drawn on the control surface. This keeps the year label docked at the top
        ' above it.
        lblYear.BringToFront()
    End Sub


    ''' <summary>
    ''' Draws the names of the staff on leave for a day, or only the count when the names don't fit
    ''' </summary>
    ''' <param name="a">Where to draw upon</param>
    ''' <param name="intCurrentDate">The index of the day that we are drawing</param>
    ''' <param name="newRect">The rectangle that we are drawing in</param>
    ''' <remarks></remarks>
    Private Sub DrawSmallWhiteGrid(ByVal a As Graphics, ByVal intCurrentDate As Integer, ByVal newRect As Rectangle)
        Dim StaffOnLeaveString As String = ""

        ' A null entry gives an empty string, so nothing but the band shows.
        If _StaffOnLeaveNames(intCurrentDate) IsNot Nothing Then
            Dim maxsize As Integer = _StaffOnLeaveNames(intCurrentDate).Count - 1
            For wc As Integer = 0 To maxsize
                ' Names are joined with the separator from message 4824, with none before the
                ' first name.
                StaffOnLeaveString = StaffOnLeaveString & If(StaffOnLeaveString = "", "", StringTable.StringTable.GetMessageText(4824)) & _StaffOnLeaveNames(intCurrentDate)(wc)
            Next
        End If

        Dim NamesFont As New Font(Me.Font.FontFamily.Name, 12)

        Dim TextSize As SizeF = a.MeasureString(StaffOnLeaveString, NamesFont)

        ' Names are drawn only if one 12-point line fits the band height. They drop to 8.25 points
        ' when too wide and wrap within the rectangle. Otherwise only the count is drawn.
        If CInt(TextSize.Height) <= newRect.Height Then
            TextSize = a.MeasureString(StaffOnLeaveString, NamesFont)

            If CInt(TextSize.Width) > newRect.Width Then
                NamesFont.Dispose()
                NamesFont = New Font(Me.Font.FontFamily.Name, 8.25F)
            End If

            a.DrawString(StaffOnLeaveString, NamesFont, Brushes.White, newRect)
        Else
            a.DrawString(CStr(_CountOfOnLeave(intCurrentDate)), NamesFont, Brushes.White, newRect)
        End If

        NamesFont.Dispose()
    End Sub


    ''' <summary>
    ''' Determines if a cell is within the range being dragged
    ''' </summary>
    ''' <param name="Col">The column of the cell</param>
    ''' <param name="Row">The row of the cell</param>
    ''' <returns>True if the cell is within the selected range</returns>
    ''' <remarks></remarks>
    Private Function IsInSelection(ByVal Col As Integer, ByVal Row As Integer) As Boolean
        ' Only the drag in progress is highlighted. A finished range is reported by
        ' _DateRangeSelected and not kept.
        If Not mboolIsMouseDown Then Return False

        Dim StartPoint As Point
        Dim EndPoint As Point

        GetOrderedDragPoints(StartPoint, EndPoint)

        ' Selection runs in reading order. Rows between the ends are fully selected, the start row
        ' from the start column, and the end row up to the end column.
        If Row > StartPoint.Y AndAlso Row < EndPoint.Y Then
            Return True
        End If

        If Row = StartPoint.Y AndAlso Row = EndPoint.Y Then
            Return Col >= StartPoint.X AndAlso Col <= EndPoint.X
        End If

        If Row = StartPoint.Y Then
            Return Col >= StartPoint.X
        End If

        If Row = EndPoint.Y Then
            Return Col <= EndPoint.X
        End If

        Return False
    End Function

    ''' <summary>Returns the drag begin and end points, ordered so that the first comes before the second.</summary>
    Private Sub GetOrderedDragPoints(ByRef StartPoint As Point, ByRef EndPoint As Point)
        StartPoint = _comodMain.Clone(miDragBeginPoint)
        EndPoint = _comodMain.Clone(miDragEndPoint)

        ' Orders by row, then column, which is date order. Either end may be the earlier one.
        If miDragEndPoint.Y < miDragBeginPoint.Y Then
            StartPoint = _comodMain.Clone(miDragEndPoint)
            EndPoint = _comodMain.Clone(miDragBeginPoint)
        ElseIf miDragEndPoint.Y = miDragBeginPoint.Y Then
            If miDragEndPoint.X < miDragBeginPoint.X Then
                StartPoint = _comodMain.Clone(miDragEndPoint)
                EndPoint = _comodMain.Clone(miDragBeginPoint)
            End If
        End If
    End Sub

    ''' <summary>Whether the date is one of the public holidays.</summary>
    Private Function IsPublicHoliday(ByVal TheDate As Date) As Boolean
        ' _HOL must be set before the first paint. Dates are compared as short date strings, so
        ' the time of day is ignored. Setting _PubHols does not refresh; new holidays show on the
        ' next paint.
        For i As Integer = 0 To _HOL.Count - 1
            If _HOL(i).DateValue.ToShortDateString() = TheDate.ToShortDateString() Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>Whether the cell at the given column and row is in a different month to the date given. False if the cell is outside the grid.</summary>
    Private Function IsDifferentMonth(ByVal TheDate As Date, ByVal Col As Integer, ByVal Row As Integer) As Boolean
        If Col >= 0 AndAlso Row >= 0 AndAlso Col < mDaysAcross AndAlso Row < mDaysDown Then
            Dim OtherDate As Date = mStartDate.AddDays(Row * mDaysAcross + Col)
            ' Only the month is compared. Neighbouring cells are at most one row of days apart.
            Return Not (TheDate.Month = OtherDate.Month)
        End If

        Return False
    End Function

    ''' <summary>Finds the column for an X position. Positions left of the grid give the first column, right of the grid the last.</summary>
    Private Function ColumnFromX(ByVal xc As Integer, ByVal yc As Integer) As Integer
        Dim ColWidth As Single = CSng((Me.Width - miGridRightMargin - 1) / mDaysAcross)

        If xc < miGridLeft Then
            Return 0
        End If

        For Col As Integer = 0 To mDaysAcross - 1
            Dim ColLeft As Integer = CInt(miGridLeft + Col * ColWidth)
            Dim ColRight As Integer = CInt(miGridLeft + (Col + 1) * ColWidth)

            If xc >= ColLeft Then
                If xc < ColRight Then
                    Return Col
                End If
            End If
        Next

        Return mDaysAcross - 1
    End Function

    ''' <summary>Takes any point from a click, and provides the X and Y position on the grid.</summary>
    ''' <param name="xc">The X point clicked upon</param>
    ''' <param name="yc">The Y point clicked upon</param>
    ''' <returns>The cell within the grid, where 0,0 is the beginning. Returns (-1,-1) if not over a cell.</returns>
    ''' <remarks></remarks>
    Private Function HitTest(ByVal xc As Integer, ByVal yc As Integer) As Point
        Dim GridWidth As Integer = Me.Width - miGridRightMargin
        Dim GridHeight As Integer = Me.Height - miGridHeightOffset

        Dim wid As Single = CSng((GridWidth - 1) / mDaysAcross)
        Dim hgt As Single = CSng((GridHeight - 1) / mDaysDown)

        For Row As Integer = 0 To mDaysDown - 1
            For Col As Integer = 0 To mDaysAcross - 1
                Dim CellLeft As Integer = CInt(miGridLeft + Col * wid)
                Dim CellTop As Integer = CInt(miGridTop + Row * hgt)
                Dim CellRight As Integer = CInt(miGridLeft + (Col + 1) * wid)
                Dim CellBottom As Integer = CInt(miGridTop + (Row + 1) * hgt)

                If xc >= CellLeft AndAlso xc < CellRight AndAlso yc >= CellTop AndAlso yc < CellBottom Then
                    Return New Point(Col, Row)
                End If
            Next
        Next

        ' Gaps and points outside the grid give (-1, -1). Callers test X for -1.
        Return New Point(-1, -1)
    End Function

    ''' <summary>Positions the buttons down the right hand side, around the middle of the control (old look only).</summary>
    Private Sub SetButtonPositions(ByVal sender As Object, ByVal e As EventArgs)
        If Not _UseNewLook Then
            ' Stacks the four buttons around mid-height with a 6 px gap. For example, a height of
            ' 353 gives a midpoint of 176, and tops of 90, 145, 179 and 213.
            Dim MidPoint As Integer = CInt(Me.Height / 2)
            Dim Gap As Integer = 6
            Dim ButtonLeft As Integer = Me.Width - (_btnUpLarge.Width + 4)

            _btnUpLarge.SetBounds(ButtonLeft, CInt(MidPoint - _btnUpSmall.Height - _btnUpLarge.Height - Gap * 1.5), 0, 0, BoundsSpecified.Location)
            _btnUpSmall.SetBounds(ButtonLeft, CInt(MidPoint - _btnUpSmall.Height - Gap * 0.5), 0, 0, BoundsSpecified.Location)
            _btnDownSmall.SetBounds(ButtonLeft, CInt(MidPoint + Gap * 0.5), 0, 0, BoundsSpecified.Location)
            _btnDownLarge.SetBounds(ButtonLeft, CInt(MidPoint + _btnDownSmall.Height + Gap * 1.5), 0, 0, BoundsSpecified.Location)
        End If

        Me.Refresh()
    End Sub

    ''' <summary>Moves the calendar back one row.</summary>
    Public Sub Process_Decrease_Small()
        ' Goes through _StartDate so the year label updates and _StartDateChanged is raised.
        _StartDate = _StartDate.AddDays(-(_DaysAcross))
    End Sub

    ''' <summary>Moves the calendar forward one row.</summary>
    Public Sub Process_Increase_Small()
        _StartDate = _StartDate.AddDays(_DaysAcross)
    End Sub

    ''' <summary>Moves the calendar back one page.</summary>
    Public Sub Process_Decrease_Large()
        ' One page is across * down days, for example 7 * 5 = 35.
        _StartDate = _StartDate.AddDays(-(_DaysAcross * _DaysDown))
    End Sub

    ''' <summary>Moves the calendar forward one page.</summary>
    Public Sub Process_Increase_Large()
        _StartDate = _StartDate.AddDays((_DaysAcross) * _DaysDown)
    End Sub

#Region "ButtonControls"


    ''' <summary>Moves back one row.</summary>
    Private Sub SmallDecrease(ByVal sender As Object, ByVal e As EventArgs) Handles _btnUpSmall.Click
        Process_Decrease_Small()
    End Sub

    ''' <summary>Moves forward one row.</summary>
    Private Sub SmallIncrease(ByVal sender As Object, ByVal e As EventArgs) Handles _btnDownSmall.Click
        Process_Increase_Small()
    End Sub

    ''' <summary>Moves back one page.</summary>
    Private Sub LargeDecrease(ByVal sender As Object, ByVal e As EventArgs) Handles _btnUpLarge.Click
        Process_Decrease_Large()
    End Sub

    ''' <summary>Moves forward one page.</summary>
    Private Sub LargeIncrease(ByVal sender As Object, ByVal e As EventArgs) Handles _btnDownLarge.Click

        Process_Increase_Large()

    End Sub


#End Region

#Region "Tooltips"

    ''' <summary>Scrolls the calendar by a row with the mouse wheel.</summary>
    Private Sub Wheel_Scroll(ByVal sender As Object, ByVal e As MouseEventArgs)
        Try
            If e.Delta < 0 Then
                ' PerformClick raises Click only when the button can be selected. With the buttons
                ' hidden in the new look, the wheel does not scroll. A negative delta moves
                ' forward.
                _btnDownSmall.PerformClick()
            ElseIf e.Delta > 0 Then
                _btnUpSmall.PerformClick()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>Shows the names of the staff on leave for the day hovered over.</summary>
    Private Sub Tooltip_Me(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Try
            Dim pt As Point = HitTest(e.X, e.Y)

            Dim DayIndex As Integer = pt.Y * mDaysAcross + pt.X

            ' A missed hit test gives -1 * across - 1, which is below zero, so the tooltip clears.
            If DayIndex < 0 Then
                ttcal.SetToolTip(Me, "")
            ElseIf pt.X >= 0 And pt.Y >= 0 Then
                If _StaffOnLeaveNames IsNot Nothing AndAlso _StaffOnLeaveNames(DayIndex) IsNot Nothing Then
                    Dim ConvertedString As String = StaffNameToTT(_StaffOnLeaveNames(DayIndex))

                    ' Set only on change, because setting it on every mouse move restarts the
                    ' tooltip.
                    If ConvertedString <> ttcal.GetToolTip(Me) Then
                        ' 10 seconds, to give time to read a long list.
                        ttcal.AutoPopDelay = 10000
                        ttcal.SetToolTip(Me, ConvertedString)
                    End If
                ElseIf ttcal.GetToolTip(Me) <> "" Then
                    ttcal.SetToolTip(Me, "")
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub


#End Region

#Region "ttcal"

    Public Function StaffNameToTT(ByVal Iem As List(Of String)) As String
        Dim total As String = ""

        For i As Integer = 0 To Iem.Count - 1
            ' Each name is wrapped in line breaks, so names are separated by blank lines.
            total = total & vbCrLf & Iem(i) & vbCrLf
        Next

        ' An empty list gives an empty string, with no dash line.
        If Not total = "" Then
            total = "-----" & total & ""
        End If

        Return total

    End Function

#End Region

End Class
End Namespace
