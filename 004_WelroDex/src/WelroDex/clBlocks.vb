Namespace WelroDex
''' <summary>
''' this class manages a span of time as a series of blocks 
''' blocks all have the same width
''' typically used to layout days in weeks, hours in days, intervals in hours
''' </summary>
Public Class clBlocks
    Private _Blocks() As Block
    Private BlockWidthInMinutes As Single
    Private _IntervalWidth As Integer
    Public ReadOnly Property IntervalWidth As Integer 'gets width of an interval in pixels
        Get
            Return _IntervalWidth
        End Get
    End Property
    Public ReadOnly Property StartTime As clTime 'returns start of first block
        Get
            If _Blocks Is Nothing Then
                Return New clTime(0, 0)
            Else
                Return _Blocks(0).Span.StartTime
            End If
        End Get
    End Property
    Public ReadOnly Property EndTime As clTime 'returns end of last block
        Get
            If _Blocks Is Nothing Then
                Return New clTime(0, 0)
            Else
                Return _Blocks(Count - 1).Span.EndTime
            End If
        End Get
    End Property
    Default Public ReadOnly Property Items(Index As Integer) As Block
        Get
            Return _Blocks(Index)
        End Get
    End Property

    ''' <summary>
    ''' creates a blocks object from a span, Interval and MaxWidth
    ''' </summary>
    Public Sub New(Span As clPeriod, Interval As Integer, MaxWidth As Integer)
        'create a set of blocks whose width does not exceed MaxWidth and represent Interval minutes
        Dim IntervalCount As Integer = 0
        Dim Time As clTime
        Dim IntervalNo As Integer
        Time = New clTime(Span.StartTime)
        ' Counts whole intervals covering the span, and a partial last one counts as whole, e.g.
        ' 0:00 to 1:30 with Interval 60 gives 2. Interval must be positive or this loop never
        ' ends.
        Do While Time < Span.EndTime
            IntervalCount += 1
            Time += Interval
        Loop
        ' Assigning to an Integer rounds the quotient, so it can round up, e.g. MaxWidth 100 over
        ' 6 intervals gives 17.
        _IntervalWidth = MaxWidth / IntervalCount 'get width needed to represent the interval given the radio setting
        ' Taking one pixel off keeps the total strictly below MaxWidth: 17 * 6 = 102 becomes 16 *
        ' 6 = 96, and 25 * 4 = 100 becomes 24 * 4 = 96.
        If _IntervalWidth * IntervalCount >= MaxWidth Then
            _IntervalWidth -= 1
        End If
        ' Holds pixels per minute, e.g. 24 pixels over a 60-minute interval gives 0.4.
        BlockWidthInMinutes = _IntervalWidth / Interval
        'now use the interval width to create blocks
        For IntervalNo = 0 To IntervalCount - 1
            ' Every block spans exactly Interval minutes, so the last block can end after
            ' Span.EndTime.
            AddBlock(New clPeriod(Span.StartTime + IntervalNo * Interval, Span.StartTime + (IntervalNo + 1) * Interval), _IntervalWidth)
        Next
    End Sub
    Public ReadOnly Property Right As Integer
        Get
            If _Blocks Is Nothing Then
                Return 0
            Else
                Return _Blocks(Count - 1).Right
            End If
        End Get
    End Property
    Public ReadOnly Property Bounds(StartTime As clTime, EndTime As clTime) As Boundary
        Get
            Return New Boundary(StartTimePos(StartTime), EndTimePos(EndTime))
        End Get
    End Property
    Public ReadOnly Property Bounds(Span As clPeriod) As Boundary
        Get
            Return New Boundary(StartTimePos(Span.StartTime), EndTimePos(Span.EndTime))
        End Get
    End Property

    ''' <summary>
    ''' get the left hand edge position of the block that contains the time given it can also be used to get the right hand edge
    ''' by subtracting one minute from the end time this method calculates the position within the block so hours are correctly
    ''' placed e.g. hour might start at 1 pixel wide and minute would be 1/60th of a pixel
    ''' </summary>
    Public ReadOnly Property StartTimePos(StartTime As clTime) As Integer
        Get
            Dim BlockNo As Integer
            Dim MinutesBeforeTime As Integer
            Dim StartBlock As Block
            If _Blocks Is Nothing Then
                Return 0
            ElseIf StartTime < _Blocks(0).Span.EndTime Then
                StartBlock = _Blocks(0)
                MinutesBeforeTime = StartTime - StartBlock.Span.StartTime
                If MinutesBeforeTime > 0 Then
                    ' A time inside the block lands one pixel past the truncated offset, e.g. 30
                    ' minutes into a block at Left 24 with 0.4 gives 24 + 12 + 1 = 37.
                    Return StartBlock.Left + Math.Truncate(MinutesBeforeTime * BlockWidthInMinutes) + 1
                Else
                    ' Times at or before the first block's start clamp to 0, without the extra
                    ' pixel.
                    Return 0
                End If
            ElseIf StartTime >= _Blocks(Count - 1).Span.StartTime Then
                StartBlock = _Blocks(Count - 1)
                ' Times at or past the end of the last block clamp to its Right edge.
                If StartTime >= StartBlock.Span.EndTime Then
                    Return StartBlock.Right
                Else
                    MinutesBeforeTime = StartTime - StartBlock.Span.StartTime
                    Return StartBlock.Left + Math.Truncate(MinutesBeforeTime * BlockWidthInMinutes) + 1
                End If
            Else
                ' The first and last blocks are handled above, so only the middle ones are
                ' searched. A time exactly on a middle block's start gives Left + 1.
                For BlockNo = 1 To Count - 2
                    StartBlock = _Blocks(BlockNo)
                    If StartTime >= StartBlock.Span.StartTime AndAlso StartTime < StartBlock.Span.EndTime Then
                        MinutesBeforeTime = StartTime - StartBlock.Span.StartTime
                        Return StartBlock.Left + Math.Truncate(MinutesBeforeTime * BlockWidthInMinutes) + 1
                    End If
                Next
                Return 0
            End If
        End Get
    End Property

    ''' <summary>
    ''' get the right hand edge position within the block that contains the time given. this method calculates the position
    ''' within the block so hours are correctly placed e.g. hour might start at 1 pixel wide and minute would be 1/60th of a pixel 
    ''' NB. use EndTime as StartTime end time can be 'tomorrow' morning the same as midnight tonight
    ''' </summary>
    Private ReadOnly Property EndTimePos(EndTime As clTime) As Integer
        Get
            Dim BlockNo As Integer
            Dim MinutesAfterTime As Integer
            Dim EndBlock As Block
            If _Blocks Is Nothing Then
                Return 0
            ElseIf EndTime <= _Blocks(0).Span.EndTime Then
                ' This value is not clamped, so an end time before the first block's start gives a
                ' position left of its Left.
                MinutesAfterTime = _Blocks(0).Span.EndTime - EndTime
                Return _Blocks(0).Right - Math.Truncate(MinutesAfterTime * BlockWidthInMinutes)
            ElseIf EndTime >= _Blocks(Count - 1).Span.EndTime Then
                Return _Blocks(Count - 1).Right
            Else
                For BlockNo = 1 To Count - 1
                    EndBlock = _Blocks(BlockNo)
                    If EndTime > EndBlock.Span.StartTime AndAlso EndTime <= EndBlock.Span.EndTime Then
                        MinutesAfterTime = EndBlock.Span.EndTime - EndTime
                        Return EndBlock.Right - Math.Truncate(MinutesAfterTime * BlockWidthInMinutes)
                    End If
                Next
                Return 0
            End If
        End Get
    End Property
    ''' <summary>
    ''' returns the number of blocks in the collection
    ''' </summary>
    Public ReadOnly Property Count As Integer
        Get
            ' Zero until the first block is added, and in that state the time and position
            ' properties also return zero values.
            If _Blocks Is Nothing Then
                Return 0
            Else
                Return _Blocks.Length
            End If
        End Get
    End Property
    'NB. widths are integers so when summing total width you will only get an approximation 
    Private Sub AddBlock(Span As clPeriod, Width As Integer)
        'adds a block to current set of blocks 
        Dim Left As Integer = 0
        ' The first block starts at pixel 0.
        If _Blocks Is Nothing Then
            ReDim _Blocks(0)
        Else
            ' Each block starts where the previous one ends, so blocks abut with no gap.
            Left = _Blocks(_Blocks.Length - 1).Left + _Blocks(_Blocks.Length - 1).Width
            ReDim Preserve _Blocks(_Blocks.Length)
        End If
        _Blocks(_Blocks.Length - 1) = New Block(Span, Left, Width)
    End Sub
    ''' <summary>
    ''' used to specify a left and right border for a control that matches a span of time within a collection of blocks
    ''' </summary>
    Public Class Boundary
        Public Sub New(Left As Integer, Right As Integer)
            Me.Left = Left
            Me.Right = Right
        End Sub
        Public ReadOnly Property Width As Integer
            Get
                Return Right - Left
            End Get
        End Property
        Public Left As Integer
        Public Right As Integer
    End Class
    ''' <summary>
    ''' specifies a left boundary and a width for a single block
    ''' note that this width is not the exact required width as 
    ''' the current implementation with this class is to store it as an integer
    ''' </summary>
    Public Class Block
        Public Sub New(Span As clPeriod, Left As Integer, Width As Integer)
            Me.Span = Span
            Me.Left = Left
            Me.Width = Width
        End Sub
        Default Public ReadOnly Property PointIsInBlock(X As Integer) As Boolean
            Get
                ' Left is inclusive and Right exclusive, so a pixel on a shared edge belongs only
                ' to the right-hand block.
                Return X >= Left AndAlso X < Right
            End Get
        End Property
        Public ReadOnly Property Right As Integer
            Get
                Return Left + Width
            End Get
        End Property
        Public Span As clPeriod
        Public Left As Integer
        Public Width As Integer
    End Class

End Class
End Namespace
