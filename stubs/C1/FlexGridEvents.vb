' Stand-in for the event arguments and handlers of the C1.Win.C1FlexGrid grid library that the program
' compiles against.
Namespace C1.Win.C1FlexGrid

    Public Class RowColEventArgs
        Inherits EventArgs
        Private ReadOnly _row As Integer
        Private ReadOnly _col As Integer

        Public Sub New(row As Integer, col As Integer)
            _row = row
            _col = col
        End Sub

        Public ReadOnly Property Row As Integer
            Get
                Return _row
            End Get
        End Property

        Public ReadOnly Property Col As Integer
            Get
                Return _col
            End Get
        End Property

        Public Property Cancel As Boolean
    End Class

    Public Class ValidateEditEventArgs
        Inherits RowColEventArgs

        Public Sub New(row As Integer, col As Integer, checkbox As CheckEnum)
            MyBase.New(row, col)
            Me.Checkbox = checkbox
        End Sub

        Public Property Checkbox As CheckEnum
    End Class

    Public Class KeyEditEventArgs
        Inherits KeyEventArgs
        Private ReadOnly _row As Integer
        Private ReadOnly _col As Integer

        Public Sub New(row As Integer, col As Integer, keyData As Keys)
            MyBase.New(keyData)
            _row = row
            _col = col
        End Sub

        Public ReadOnly Property Row As Integer
            Get
                Return _row
            End Get
        End Property

        Public ReadOnly Property Col As Integer
            Get
                Return _col
            End Get
        End Property
    End Class

    Public Class KeyPressEditEventArgs
        Inherits KeyPressEventArgs
        Private ReadOnly _row As Integer
        Private ReadOnly _col As Integer

        Public Sub New(row As Integer, col As Integer, keyChar As Char)
            MyBase.New(keyChar)
            _row = row
            _col = col
        End Sub

        Public ReadOnly Property Row As Integer
            Get
                Return _row
            End Get
        End Property

        Public ReadOnly Property Col As Integer
            Get
                Return _col
            End Get
        End Property
    End Class

    Public Class SortColEventArgs
        Inherits EventArgs
        Private ReadOnly _col As Integer

        Public Sub New(col As Integer, order As SortFlags)
            _col = col
            Me.Order = order
        End Sub

        Public ReadOnly Property Col As Integer
            Get
                Return _col
            End Get
        End Property

        Public Property Order As SortFlags
        Public Property Cancel As Boolean
        Public Property Handled As Boolean
    End Class

    Public Class RangeEventArgs
        Inherits EventArgs
        Private ReadOnly _old As CellRange
        Private ReadOnly _new As CellRange

        Public Sub New(oldRange As CellRange, newRange As CellRange)
            _old = oldRange
            _new = newRange
        End Sub

        Public ReadOnly Property OldRange As CellRange
            Get
                Return _old
            End Get
        End Property

        Public ReadOnly Property NewRange As CellRange
            Get
                Return _new
            End Get
        End Property

        Public Property Cancel As Boolean
    End Class

    Public Class BeforeMouseDownEventArgs
        Inherits MouseEventArgs

        Public Sub New(e As MouseEventArgs)
            MyBase.New(e.Button, e.Clicks, e.X, e.Y, e.Delta)
        End Sub

        Public Property Cancel As Boolean
    End Class

    ''' <summary>
    ''' Carries only one row and one column. The library's GridChangedEventArgs also reports the
    ''' kind of change and the last row and column of the changed range (r2, c2).
    ''' </summary>
    Public Class GridChangedEventArgs
        Inherits EventArgs
        Private ReadOnly _r1 As Integer
        Private ReadOnly _c1 As Integer

        Public Sub New(row As Integer, col As Integer)
            _r1 = row
            _c1 = col
        End Sub

        Public ReadOnly Property r1 As Integer
            Get
                Return _r1
            End Get
        End Property

        Public ReadOnly Property c1 As Integer
            Get
                Return _c1
            End Get
        End Property
    End Class

    Public Class OwnerDrawCellEventArgs
        Inherits EventArgs
        Private ReadOnly _graphics As Graphics
        Private ReadOnly _row As Integer
        Private ReadOnly _col As Integer
        Friend DrawContent As Boolean
        Friend DrawBack As Boolean

        Public Sub New(graphics As Graphics, row As Integer, col As Integer, style As CellStyle, bounds As Rectangle, text As String, image As Image)
            _graphics = graphics
            _row = row
            _col = col
            Me.Style = style
            Me.Bounds = bounds
            Me.Text = text
            Me.Image = image
        End Sub

        Public ReadOnly Property Graphics As Graphics
            Get
                Return _graphics
            End Get
        End Property

        Public ReadOnly Property Row As Integer
            Get
                Return _row
            End Get
        End Property

        Public ReadOnly Property Col As Integer
            Get
                Return _col
            End Get
        End Property

        Public Property Style As CellStyle
        Public Property Bounds As Rectangle
        Public Property Text As String
        Public Property Image As Image
        Public Property Handled As Boolean

        ' Lets the grid draw the cell itself after the handler has drawn part of it.
        Public Sub DrawCell()
            ' Draws nothing here; it only sets the two Friend flags and Handled. The library's
            ' DrawCell paints the cell's background and content onto Graphics at once, using the
            ' current Style, Text and Image.
            DrawBack = True
            DrawContent = True
            Handled = True
        End Sub
    End Class

    Public Class DragRowColEventArgs
        Inherits EventArgs
        Private ReadOnly _col As Integer

        Public Sub New(col As Integer, position As Integer)
            _col = col
            Me.Position = position
        End Sub

        Public ReadOnly Property Col As Integer
            Get
                Return _col
            End Get
        End Property

        Public Property Position As Integer
        Public Property Cancel As Boolean
    End Class

    Public Delegate Sub DragRowColEventHandler(sender As Object, e As DragRowColEventArgs)
    Public Delegate Sub RowColEventHandler(sender As Object, e As RowColEventArgs)
    Public Delegate Sub ValidateEditEventHandler(sender As Object, e As ValidateEditEventArgs)
    Public Delegate Sub KeyEditEventHandler(sender As Object, e As KeyEditEventArgs)
    Public Delegate Sub KeyPressEditEventHandler(sender As Object, e As KeyPressEditEventArgs)
    Public Delegate Sub SortColEventHandler(sender As Object, e As SortColEventArgs)
    Public Delegate Sub RangeEventHandler(sender As Object, e As RangeEventArgs)
    Public Delegate Sub BeforeMouseDownEventHandler(sender As Object, e As BeforeMouseDownEventArgs)
    Public Delegate Sub GridChangedEventHandler(sender As Object, e As GridChangedEventArgs)
    Public Delegate Sub OwnerDrawCellEventHandler(sender As Object, e As OwnerDrawCellEventArgs)

End Namespace
