' Stand-in for the cell styles of the C1.Win.C1FlexGrid grid library that the program compiles against:
' CellStyle (named, each value either set or taken from the style it is based on), its border, and the
' grid's style collection with the built-in styles (Normal, Fixed, Highlight, Subtotal0..5, ...).
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing

Namespace C1.Win.C1FlexGrid

    Public Class CellStyle
        Friend ReadOnly Values As New Dictionary(Of String, Object)
        Friend BaseStyle As CellStyle
        Friend Grid As C1FlexGridBase
        Private _border As CellBorder
        Private _name As String

        Friend Sub New(grid As C1FlexGridBase, name As String, baseStyle As CellStyle)
            Me.Grid = grid
            _name = name
            Me.BaseStyle = baseStyle
        End Sub

        Public Property Name As String
            Get
                Return _name
            End Get
            Set(value As String)
                _name = value
            End Set
        End Property

        ' Looks the value up in this style and the styles it is based on, stopping before stopAt.
        Friend Function TryGetValue(key As String, ByRef value As Object, Optional stopAt As CellStyle = Nothing) As Boolean
            Dim s As CellStyle = Me
            Do While s IsNot Nothing AndAlso s IsNot stopAt
                If s.Values.TryGetValue(key, value) Then Return True
                s = s.BaseStyle
            Loop
            Return False
        End Function

        Friend Function GetValue(key As String) As Object
            Dim v As Object = Nothing
            If TryGetValue(key, v) Then Return v
            Return DefaultValue(key, Grid)
        End Function

        Friend Shared Function DefaultValue(key As String, grid As C1FlexGridBase) As Object
            Select Case key
                Case "BackColor" : Return If(grid Is Nothing, SystemColors.Window, grid.BackColor)
                Case "ForeColor" : Return SystemColors.WindowText
                Case "Font" : Return If(grid Is Nothing, Control.DefaultFont, grid.Font)
                Case "TextAlign" : Return TextAlignEnum.GeneralCenter
                Case "WordWrap" : Return False
                Case "ImageAlign" : Return ImageAlignEnum.LeftCenter
                Case "Margins" : Return New Margins(2, 2, 1, 1)
                Case "Border.Style" : Return BorderStyleEnum.Flat
                Case "Border.Color" : Return SystemColors.ControlDark
                Case "Border.Width" : Return 1
                Case "Border.Direction" : Return BorderDirEnum.Both
                Case Else : Return Nothing
            End Select
        End Function

        Friend Sub SetValue(key As String, value As Object)
            Values(key) = value
            If Grid IsNot Nothing Then Grid.Invalidate()
        End Sub

        Public Property BackColor As Color
            Get
                Return CType(GetValue("BackColor"), Color)
            End Get
            Set(value As Color)
                SetValue("BackColor", value)
            End Set
        End Property

        Public Property ForeColor As Color
            Get
                Return CType(GetValue("ForeColor"), Color)
            End Get
            Set(value As Color)
                SetValue("ForeColor", value)
            End Set
        End Property

        Public Property Font As Font
            Get
                Return CType(GetValue("Font"), Font)
            End Get
            Set(value As Font)
                SetValue("Font", value)
            End Set
        End Property

        Public Property TextAlign As TextAlignEnum
            Get
                Return CType(GetValue("TextAlign"), TextAlignEnum)
            End Get
            Set(value As TextAlignEnum)
                SetValue("TextAlign", value)
            End Set
        End Property

        Public Property WordWrap As Boolean
            Get
                Return CBool(GetValue("WordWrap"))
            End Get
            Set(value As Boolean)
                SetValue("WordWrap", value)
            End Set
        End Property

        Public Property ImageAlign As ImageAlignEnum
            Get
                Return CType(GetValue("ImageAlign"), ImageAlignEnum)
            End Get
            Set(value As ImageAlignEnum)
                SetValue("ImageAlign", value)
            End Set
        End Property

        Public Property Margins As Margins
            Get
                Return CType(GetValue("Margins"), Margins)
            End Get
            Set(value As Margins)
                SetValue("Margins", value)
            End Set
        End Property

        ' .NET format string applied to the cell's value when it is shown.
        Public Property Format As String
            Get
                Return CStr(GetValue("Format"))
            End Get
            Set(value As String)
                SetValue("Format", value)
            End Set
        End Property

        Public Property DataType As Type
            Get
                Return CType(GetValue("DataType"), Type)
            End Get
            Set(value As Type)
                SetValue("DataType", value)
            End Set
        End Property

        Public Property DataMap As IDictionary
            Get
                Return CType(GetValue("DataMap"), IDictionary)
            End Get
            Set(value As IDictionary)
                SetValue("DataMap", value)
            End Set
        End Property

        Public Property ComboList As String
            Get
                Return CStr(GetValue("ComboList"))
            End Get
            Set(value As String)
                SetValue("ComboList", value)
            End Set
        End Property

        ''' <summary>
        ''' This stub only stores the mask. StartEditing here opens a plain text box or a combo box
        ''' and never reads it. C1FlexGrid instead edits a cell that has an edit mask through that
        ''' mask.
        ''' </summary>
        Public Property EditMask As String
            Get
                Return CStr(GetValue("EditMask"))
            End Get
            Set(value As String)
                SetValue("EditMask", value)
            End Set
        End Property

        Public Property UserData As Object

        Public ReadOnly Property Border As CellBorder
            Get
                If _border Is Nothing Then _border = New CellBorder(Me)
                Return _border
            End Get
        End Property

        ' Copies the values set on another style onto this one.
        Public Sub MergeWith(source As CellStyle)
            If source Is Nothing Then Return
            For Each kv In source.Values
                Values(kv.Key) = kv.Value
            Next
            If Grid IsNot Nothing Then Grid.Invalidate()
        End Sub

        Public Sub Clear()
            Values.Clear()
            If Grid IsNot Nothing Then Grid.Invalidate()
        End Sub

        Public Overrides Function ToString() As String
            Return _name
        End Function
    End Class

    Public Class CellBorder
        Private ReadOnly _style As CellStyle

        Friend Sub New(style As CellStyle)
            _style = style
        End Sub

        Public Property Style As BorderStyleEnum
            Get
                Return CType(_style.GetValue("Border.Style"), BorderStyleEnum)
            End Get
            Set(value As BorderStyleEnum)
                _style.SetValue("Border.Style", value)
            End Set
        End Property

        Public Property Color As Color
            Get
                Return CType(_style.GetValue("Border.Color"), Color)
            End Get
            Set(value As Color)
                _style.SetValue("Border.Color", value)
            End Set
        End Property

        Public Property Width As Integer
            Get
                Return CInt(_style.GetValue("Border.Width"))
            End Get
            Set(value As Integer)
                _style.SetValue("Border.Width", value)
            End Set
        End Property

        Public Property Direction As BorderDirEnum
            Get
                Return CType(_style.GetValue("Border.Direction"), BorderDirEnum)
            End Get
            Set(value As BorderDirEnum)
                _style.SetValue("Border.Direction", value)
            End Set
        End Property
    End Class

    ' The grid's named styles. The built-in ones exist from the start; Add makes custom ones based on Normal.
    Public Class CellStyleCollection
        Implements IEnumerable

        Private ReadOnly _grid As C1FlexGridBase
        Private ReadOnly _styles As New List(Of CellStyle)

        Friend Sub New(grid As C1FlexGridBase)
            _grid = grid
            Dim normal As New CellStyle(grid, "Normal", Nothing)
            _styles.Add(normal)
            For Each n As String In [Enum].GetNames(GetType(CellStyleEnum))
                If n <> "Normal" Then _styles.Add(New CellStyle(grid, n, normal))
            Next
            Fixed.Values("BackColor") = SystemColors.Control
            Fixed.Values("ForeColor") = SystemColors.ControlText
            Fixed.Values("Border.Color") = SystemColors.ControlDark
            Highlight.Values("BackColor") = SystemColors.Highlight
            Highlight.Values("ForeColor") = SystemColors.HighlightText
            Me("EmptyArea").Values("BackColor") = SystemColors.AppWorkspace
            Me("EmptyArea").Values("Border.Style") = BorderStyleEnum.None
            Me("Frozen").Values("BackColor") = Color.Beige
            Me("GrandTotal").Values("BackColor") = Color.Black
            Me("GrandTotal").Values("ForeColor") = Color.White
            Dim shades() As Color = {Color.DimGray, Color.Gray, Color.DarkGray, Color.Silver, Color.Gainsboro, Color.WhiteSmoke}
            For i As Integer = 0 To 5
                Me("Subtotal" & i).Values("BackColor") = shades(i)
                Me("Subtotal" & i).Values("ForeColor") = If(i < 2, Color.White, Color.Black)
            Next
        End Sub

        Default Public ReadOnly Property Item(name As String) As CellStyle
            Get
                For Each s In _styles
                    If String.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase) Then Return s
                Next
                Return Nothing
            End Get
        End Property

        Default Public ReadOnly Property Item(style As CellStyleEnum) As CellStyle
            Get
                Return Me(style.ToString())
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As CellStyle
            Get
                Return _styles(index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _styles.Count
            End Get
        End Property

        Public ReadOnly Property Normal As CellStyle
            Get
                Return _styles(0)
            End Get
        End Property

        Public ReadOnly Property Alternate As CellStyle
            Get
                Return Me("Alternate")
            End Get
        End Property

        Public ReadOnly Property Fixed As CellStyle
            Get
                Return Me("Fixed")
            End Get
        End Property

        Public ReadOnly Property Highlight As CellStyle
            Get
                Return Me("Highlight")
            End Get
        End Property

        Public ReadOnly Property Focus As CellStyle
            Get
                Return Me("Focus")
            End Get
        End Property

        Public ReadOnly Property Frozen As CellStyle
            Get
                Return Me("Frozen")
            End Get
        End Property

        Public ReadOnly Property EmptyArea As CellStyle
            Get
                Return Me("EmptyArea")
            End Get
        End Property

        Public ReadOnly Property SelectedColumnHeader As CellStyle
            Get
                Return Me("SelectedColumnHeader")
            End Get
        End Property

        Public ReadOnly Property SelectedRowHeader As CellStyle
            Get
                Return Me("SelectedRowHeader")
            End Get
        End Property

        Public Function Contains(name As String) As Boolean
            Return Me(name) IsNot Nothing
        End Function

        ' A name already held gives back that style.
        Public Function Add(name As String) As CellStyle
            Return Add(name, Normal)
        End Function

        Public Function Add(name As String, basedOn As CellStyle) As CellStyle
            Dim s As CellStyle = Me(name)
            If s IsNot Nothing Then Return s
            s = New CellStyle(_grid, name, If(basedOn, Normal))
            _styles.Add(s)
            Return s
        End Function

        Public Function Add(name As String, basedOn As String) As CellStyle
            Return Add(name, Me(basedOn))
        End Function

        Public Sub Remove(name As String)
            Dim s As CellStyle = Me(name)
            If s IsNot Nothing AndAlso s IsNot Normal Then _styles.Remove(s)
        End Sub

        Public Sub Remove(style As CellStyle)
            If style IsNot Nothing AndAlso style IsNot Normal Then _styles.Remove(style)
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _styles.GetEnumerator()
        End Function
    End Class

End Namespace
