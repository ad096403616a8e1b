' Paints print cells onto a GDI+ Graphics surface, each cell being a PrintBox with a position,
' colours and border flags taken from clPrintData.enumBorders. A caller builds a box and then
' calls Draw. Draw fills the background and strokes the borders before it renders the text, so the
' text always sits on top of the fill. Each edge's thickness comes from two flag sets: a bold flag
' gives two pixels and a plain flag gives one. The overload that takes a font name can also shrink
' the text until it fits the box height.
Imports System.Drawing.Printing
Imports C1.C1Report
Imports C1.C1Pdf

Namespace WelroDex
Public Module modPrint

	''' <summary>
	''' Apart from NotSet the values run from 0 to 8, and DrawString splits each one into a
	''' horizontal part and a vertical part.
	''' </summary>
	<Serializable> _
	Public Enum enumTextAlignment
		' Not set: the cell keeps its row's default alignment.
		NotSet = -1
		TopLeft
		TopCentre
		TopRight
		MiddleLeft
		MiddleCentre
		MiddleRight
		BottomLeft
		BottomCentre
		BottomRight
	End Enum

	<Serializable> _
	Public Class PrintBox

		Public X As Integer
		Public Y As Integer

		Public Width As Integer
		Public Height As Integer


		Public ForeColour As Color
		Public BackColour As Color

		Public Borders As clPrintData.enumBorders
		Public BoldBorders As clPrintData.enumBorders

		''' <summary>
		''' Every constructor sets both offsets to 0. A positive TopBorderOffset moves the top line
		''' up, and a positive BottomBorderOffset moves the bottom line down, without changing the
		''' filled area.
		''' </summary>
		Public TopBorderOffset As Integer
		Public BottomBorderOffset As Integer


		Public Sub New(ByVal X As Integer, ByVal Y As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal ForeColour As Color, ByVal BackColour As Color, ByVal Borders As clPrintData.enumBorders, ByVal BoldBorders As clPrintData.enumBorders)
			Me.X = X
			Me.Y = Y
			Me.Width = Width
			Me.Height = Height

			Me.ForeColour = ForeColour
			Me.BackColour = BackColour

			Me.Borders = Borders
			Me.BoldBorders = BoldBorders

			Me.TopBorderOffset = 0
			Me.BottomBorderOffset = 0
		End Sub

		''' <summary>
		''' Takes Left, Top, Width and Height from the location and otherwise matches the coordinate
		''' constructor.
		''' </summary>
		Public Sub New(ByVal Loc As clPrint.clLocation, ByVal ForeColour As Color, ByVal BackColour As Color, ByVal Borders As clPrintData.enumBorders, ByVal BoldBorders As clPrintData.enumBorders)
			Me.X = Loc.Left
			Me.Y = Loc.Top
			Me.Width = Loc.Width
			Me.Height = Loc.Height

			Me.ForeColour = ForeColour
			Me.BackColour = BackColour

			Me.Borders = Borders
			Me.BoldBorders = BoldBorders

			Me.TopBorderOffset = 0
			Me.BottomBorderOffset = 0
		End Sub

		Public Sub Draw(ByVal Graphics As Graphics, ByVal Text As String, ByVal FontName As String, ByVal FontStyle As FontStyle, ByVal FontSize As Integer, ByVal Alignment As enumTextAlignment, Optional ByVal isBody As Boolean = False, Optional ByVal ResizeText As Boolean = False)
			DrawBackground(Graphics, isBody)


			' The size is in pixels, so the same FontSize gives the same height in pixels on any
			' device resolution.
			Dim Font As New Font(FontName, FontSize, FontStyle, GraphicsUnit.Pixel)

			' Each pass rebuilds the font at the current size, measures the wrapped text and then
			' cuts the size by 1%. The loop stops once the text fits within Height minus 10 or the
			' size reaches 8 or below. For a 20 px start the sizes run 20, 19.8, 19.602 and so on.
			' The font kept is always the last one measured.
			If ResizeText = True Then
				Dim Size As Single = Font.Size

				Dim Area As SizeF = New SizeF(Me.Width, Me.Height)

				Dim NewArea As SizeF
				Do
					Dim OldFont As Font = Font
					Font = New Font(OldFont.Name, Size, OldFont.Style, GraphicsUnit.Pixel)
					OldFont.Dispose()

					NewArea = Graphics.MeasureString(Text, Font, Area)
					Size *= 0.99F
				Loop While (NewArea.Height > (Me.Height - 10)) AndAlso Size > 8

				' This forces 8 px whenever Size ends below 8. That happens when shrinking crosses
				' 8, for example 8.05 becoming 7.97. It also happens when the requested size
				' already starts below 8, so a 6 px font comes out at 8 px.
				If Size < 8 Then
					Dim OldFont As Font = Font
					Font = New Font(OldFont.Name, 8, OldFont.Style, GraphicsUnit.Pixel)
					OldFont.Dispose()
				End If
			End If

			DrawString(Graphics, Text, Font, Alignment)
		End Sub

		Public Sub Draw(ByVal Graphics As Graphics, ByVal Text As String, ByVal Font As Font, ByVal Alignment As enumTextAlignment, Optional ByVal isBody As Boolean = False)
			DrawBackground(Graphics, isBody)
			DrawString(Graphics, Text, Font, Alignment)
		End Sub

		''' <summary>
		''' A bold flag outranks a plain one, so an edge with both flags set reports 2.
		''' </summary>
		Public Property LeftBorderWidth() As Integer
			Get
				If (BoldBorders And clPrintData.enumBorders.LEFT) <> 0 Then
					Return 2
				ElseIf (Borders And clPrintData.enumBorders.LEFT) <> 0 Then
					Return 1
				Else
					Return 0
				End If
			End Get
			Set(ByVal value As Integer)
				Select Case value
					Case 0
						If (Borders And clPrintData.enumBorders.LEFT) <> 0 Then
							Borders = Borders And Not (clPrintData.enumBorders.LEFT)
						End If
						If (BoldBorders And clPrintData.enumBorders.LEFT) <> 0 Then
							BoldBorders = BoldBorders And Not (clPrintData.enumBorders.LEFT)
						End If
					' The bold flag is left untouched here, so if it was already set the getter
					' still returns 2.
					Case 1
						Borders = Borders Or (clPrintData.enumBorders.LEFT)
					' Any value other than 0 or 1, including negatives, sets the bold flag.
					Case Else
						BoldBorders = BoldBorders Or (clPrintData.enumBorders.LEFT)
				End Select
			End Set
		End Property

		Public ReadOnly Property RightBorderWidth() As Integer
			Get
				If ((BoldBorders And clPrintData.enumBorders.RIGHT) <> 0) Then
					Return 2
				ElseIf (Borders And clPrintData.enumBorders.RIGHT) <> 0 Then
					Return 1
				Else
					Return 0
				End If
			End Get
		End Property

		Public ReadOnly Property TopBorderWidth() As Integer
			Get
				If ((BoldBorders And clPrintData.enumBorders.TOP) <> 0) Then
					Return 2
				ElseIf ((Borders And clPrintData.enumBorders.TOP) <> 0) Then
					Return 1
				Else
					Return 0
				End If
			End Get
		End Property

		Public ReadOnly Property BottomBorderWidth() As Integer
			Get
				If ((BoldBorders And clPrintData.enumBorders.BOTTOM) <> 0) Then
					Return 2
				ElseIf ((Borders And clPrintData.enumBorders.BOTTOM) <> 0) Then
					Return 1
				Else
					Return 0
				End If
			End Get
		End Property

		Public ReadOnly Property Right() As Integer
			Get
				Return X + Width
			End Get
		End Property

		Public ReadOnly Property Bottom() As Integer
			Get
				Return Y + Height
			End Get
		End Property

		''' <summary>
		''' The left edge draws its lines at X and X+1, and the right edge draws them at Right and
		''' Right-1, so a thick border grows inward.
		''' </summary>
		Private Sub DrawBackground(ByVal Graphics As Graphics, Optional ByVal isBody As Boolean = False)
			Dim Brush As New SolidBrush(BackColour)
			Graphics.FillRectangle(Brush, X, Y, Width, Height)
			Brush.Dispose()

			' Left
			For i As Integer = 0 To (LeftBorderWidth - 1)
				Graphics.DrawLine(Pens.Black, X + i, Y, X + i, Bottom)
			Next

			' Right
			For i As Integer = 0 To (RightBorderWidth - 1)
				Graphics.DrawLine(Pens.Black, Right - i, Y, Right - i, Bottom)
			Next

			' Body cells keep only their vertical borders, so stacked body rows show no horizontal
			' lines between them.
			If isBody = True Then Exit Sub

			' Top
			For i As Integer = 0 To (TopBorderWidth - 1)
				Graphics.DrawLine(Pens.Black, X, Y + i - TopBorderOffset, Right, Y + i - TopBorderOffset)
			Next

			' Bottom
			For i As Integer = 0 To (BottomBorderWidth - 1)
				Graphics.DrawLine(Pens.Black, X, Bottom - i + BottomBorderOffset, Right, Bottom - i + BottomBorderOffset)
			Next

		End Sub

		Private Sub DrawString(ByVal Graphics As Graphics, ByVal Text As String, ByVal Font As Font, ByVal Alignment As enumTextAlignment)
			' The rectangle starts one pixel before the inner border edge. For example, X=10 and
			' Width=100 with a bold left border and a plain right border give a rectangle at 11
			' that is 100 wide.
			Dim Loc As New Rectangle(X + LeftBorderWidth - 1, Y + TopBorderWidth - 1, Me.Width - RightBorderWidth + 1, Me.Height - BottomBorderWidth + 1)

			Dim Format As New StringFormat

			Select Case Alignment
				Case enumTextAlignment.TopLeft, enumTextAlignment.BottomLeft, enumTextAlignment.MiddleLeft
					Format.Alignment = StringAlignment.Near
				Case enumTextAlignment.TopCentre, enumTextAlignment.MiddleCentre, enumTextAlignment.BottomCentre
					Format.Alignment = StringAlignment.Center
				' Right-aligned values fall here, and so does NotSet, whose vertical placement
				' then comes out as Near.
				Case Else
					Format.Alignment = StringAlignment.Far
			End Select

			Select Case Alignment
				Case enumTextAlignment.MiddleCentre, enumTextAlignment.MiddleLeft, enumTextAlignment.MiddleRight
					Format.LineAlignment = StringAlignment.Center
				Case enumTextAlignment.BottomLeft, enumTextAlignment.BottomCentre, enumTextAlignment.BottomRight
					Format.LineAlignment = StringAlignment.Far
				Case Else
					Format.LineAlignment = StringAlignment.Near
			End Select

			Using TextBrush As New SolidBrush(ForeColour)
				Graphics.DrawString(Text, Font, TextBrush, Loc, Format)
			End Using
			Format.Dispose()
		End Sub

	End Class

End Module
End Namespace
