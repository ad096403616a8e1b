Namespace WelroDex
Partial Public Class clsSkin2

    Partial Private Class SkinRenderer
        Inherits ToolStripProfessionalRenderer

        Protected Overrides Sub OnRenderToolStripPanelBackground(ByVal e As ToolStripPanelRenderEventArgs)
            ' Point.Empty is the panel's own origin, so the rectangle covers the whole panel
            ' surface.
            Dim MyControlRectangle As New Rectangle(Point.Empty, e.ToolStripPanel.Size)
            Dim MyBrush As New SolidBrush(Color.Red)
            e.Graphics.FillRectangle(MyBrush, MyControlRectangle)
            MyBrush.Dispose()
        End Sub

        ''' <summary>
        ''' Because the body is empty and the base method is not called, the image margin beside
        ''' menu items is never painted.
        ''' </summary>
        Protected Overrides Sub OnRenderImageMargin(ByVal e As ToolStripRenderEventArgs)

        End Sub

        Protected Overrides Sub OnRenderDropDownButtonBackground(ByVal e As ToolStripItemRenderEventArgs)
            MyBase.OnRenderDropDownButtonBackground(e)
        End Sub


        Protected Overrides Sub OnRenderOverflowButtonBackground(ByVal e As ToolStripItemRenderEventArgs)
            MyBase.OnRenderOverflowButtonBackground(e)

        End Sub

        ' Repeats SkinRenderer.OnRenderItemText of clsSkin2.14.vb (line 216), the copy that is built.
#If False Then
        Protected Overrides Sub OnRenderItemText(ByVal e As ToolStripItemTextRenderEventArgs)
            Dim si As ToolStripItem
            si = e.Item
            ' These colours are written onto the item on every text paint, so any colours set on
            ' it elsewhere are overwritten.
            si.BackColor = Color.Blue
            si.ForeColor = Color.Yellow
            MyBase.OnRenderItemText(e)
        End Sub
#End If
    End Class

    Partial Public Class HlsColor
        ''' <summary>
        ''' All components start at zero, so a blank instance is opaque black with zero hue and
        ''' saturation, and the two halves already agree.
        ''' </summary>
        Private _redValue As Byte = 0
        Private _greenValue As Byte = 0
        Private _blueValue As Byte = 0
        Private _hueValue As Double = 0
        Private _luminanceValue As Double = 0
        Private _saturationValue As Double = 0

        'Get or set the red component of the color
        Public Property Red() As Byte
            Get
                Return _redValue
            End Get
            Set(
                ByVal value As Byte)
                _redValue = value
                UpdateHslFromRgb()
            End Set
        End Property

        'Get or set the green component of the color
        Public Property Green() As Byte
            Get
                Return _greenValue
            End Get
            Set(
                ByVal value As Byte)
                _greenValue = value
                UpdateHslFromRgb()
            End Set
        End Property

        'Get or set the blue component of the color
        Public Property Blue() As Byte
            Get
                Return _blueValue
            End Get
            Set(
                ByVal value As Byte)
                _blueValue = value
                UpdateHslFromRgb()
            End Set
        End Property

        'Get or set the luminance component of the color
        Public Property Luminance() As Double
            Get
                Return _luminanceValue
            End Get
            Set(
                ByVal value As Double)
                If value < 0 Or value > 1 Then _
                    Throw New ArgumentOutOfRangeException("Luminance", "Must be between 0 and 1.")
                _luminanceValue = value
                UpdateRgbFromHsl()
            End Set
        End Property

        'Get or set the hue component of the color
        Public Property Hue() As Double
            Get
                Return _hueValue
            End Get
            Set(
                ByVal value As Double)
                If value < 0 Or value > 360 Then _
                     Throw New ArgumentOutOfRangeException("Hue", "Must be between 0 and 360.")
                _hueValue = value
                UpdateRgbFromHsl()
            End Set
        End Property

        'Get or set the saturation component of the color
        Public Property Saturation() As Double
            Get
                Return _saturationValue
            End Get
            Set(
                    ByVal value As Double)
                If value < 0 Or value > 1 Then _
                    Throw New ArgumentOutOfRangeException("Saturation", "Must be between 0 and 1.")
                _saturationValue = value
                UpdateRgbFromHsl()
            End Set
        End Property

        'Get or set the actual RGB color
        Public Property Color() As Color
            Get
                ' FromArgb with three values always gives an opaque colour, and the setter below
                ' ignores the incoming alpha, so transparency never survives a round trip.
                Return System.Drawing.Color.FromArgb(_redValue, _greenValue, _blueValue)
            End Get
            Set(
                    ByVal value As Color)
                _redValue = value.R
                _greenValue = value.G
                _blueValue = value.B
                UpdateHslFromRgb()
            End Set
        End Property

        'Make the visible color lighter
        Public Sub LightenColor(ByVal lightenBy As Double)
            ' The lightening factor is proportional, so 0.2 turns luminance 0.5 into 0.6, and
            ' black (luminance 0) never lightens.
            _luminanceValue *= (1 + lightenBy)
            If _luminanceValue > 1 Then _luminanceValue = 1
            UpdateRgbFromHsl()
        End Sub


        'Make the visible color darker
        Public Sub DarkenColor(ByVal darkenBy As Double)
            ' The darkening value is a factor rather than an amount, so 0.8 keeps 80% of the
            ' current luminance.
            _luminanceValue *= darkenBy
            UpdateRgbFromHsl()
        End Sub

        'Initialize the color from a System.Drawing.Color
        Public Sub New(
              ByVal c As Color)
            _redValue = c.R
            _greenValue = c.G
            _blueValue = c.B
            UpdateHslFromRgb()
        End Sub

        'Initialize the color from HLS double values
        Public Sub New(
              ByVal hue As Double,
              ByVal luminance As Double,
              ByVal saturation As Double)
            'Check ranges
            If saturation < 0 Or saturation > 1 Then _
                Throw New ArgumentOutOfRangeException("Saturation", "Must be between 0 and 1.")

            If hue < 0 Or hue > 360 Then _
                Throw New ArgumentOutOfRangeException("Hue", "Must be between 0 and 360.")

            If luminance < 0 Or luminance > 1 Then _
                Throw New ArgumentOutOfRangeException("Luminance", "Must be between 0 and 1.")

            ' All three values are stored before a single conversion, whereas setting Hue,
            ' Luminance and Saturation one by one converts after each step.
            _hueValue = hue
            _luminanceValue = luminance
            _saturationValue = saturation
            UpdateRgbFromHsl()
        End Sub

        'Initialize a blank color
        Public Sub New()
        End Sub

        'Update the hue, saturation, and luminance values
        Private Sub UpdateHslFromRgb()
            'First get max & min color values
            Dim minValue As Byte = Math.Min(_redValue, Math.Min(_greenValue, _blueValue))
            Dim maxValue As Byte = Math.Max(_redValue, Math.Max(_greenValue, _blueValue))
            Dim difference As Double = CDbl(maxValue) - CDbl(minValue)
            Dim sum As Double = CDbl(maxValue) + CDbl(minValue)

            'Calculate Luminance
            _luminanceValue = sum / 510

            'Calculate Saturation, if any
            If maxValue = minValue Then
                'Then we have a shade of gray,
                'which has no hue or saturation
                _saturationValue = 0
                _hueValue = 0
            Else
                ' Each delta lies between 0 and 1 and is 0 for the channel that holds the maximum.
                Dim redDelta As Double = (maxValue - _redValue) / difference
                Dim greenDelta As Double = (maxValue - _greenValue) / difference
                Dim blueDelta As Double = (maxValue - _blueValue) / difference

                'Otherwise, calculate saturation
                If _luminanceValue <= 0.5 Then
                    ' The sum here is at least 1 because max exceeds min; for example, red 200,
                    ' green 100, blue 0 gives 200 / 200 = 1.
                    _saturationValue = difference / sum
                Else
                    ' For example, red 255, green 200, blue 155 gives sum 410 and saturation 100 /
                    ' (510 - 410) = 1.
                    _saturationValue = difference / (510 - sum)
                End If

                'Calculate Hue
                'First, Red is situated at 0 degrees
                If _redValue = maxValue Then _
                    _hueValue = 60 * (6 + blueDelta - greenDelta)

                'Second, green is at +120 degrees
                If _greenValue = maxValue Then _
                    _hueValue = 60 * (2 + redDelta - blueDelta)

                'Finally, blue is at +240 degrees
                If _blueValue = maxValue Then _
                    _hueValue = 60 * (4 + greenDelta - redDelta)

                'Keep Hue within the circle
                If _hueValue > 360 Then _
                    _hueValue -= 360

            End If
        End Sub

        ''' <summary>
        ''' Rebuilds red, green and blue from the stored hue, luminance and saturation; any RGB
        ''' setter recomputes all three HSL values in turn.
        ''' </summary>
        Private Sub UpdateRgbFromHsl()
            'Calculate RGB color values from HLS and set values
            If _saturationValue = 0 Then
                'A shade of gray
                _redValue = CByte(_luminanceValue * 255)
                _greenValue = _redValue
                _blueValue = _redValue
            Else
                'First, calculate Saturation values
                Dim Sat1, Sat2 As Double
                If _luminanceValue <= 0.5 Then
                    Sat2 = _luminanceValue + _luminanceValue * _saturationValue
                Else
                    Sat2 = (_luminanceValue + _saturationValue) - (_luminanceValue * _saturationValue)
                End If
                ' For example, luminance 0.5 and saturation 1 give Sat2 = 1 and Sat1 = 0.
                Sat1 = 2 * _luminanceValue - Sat2

                'Based on the hue, set the values along the axis:
                ' Red at 0 degrees, green at 120 degrees,
                ' and blue at 240 degrees around the circle
                _redValue = ComputeChannel(Sat1, Sat2, _hueValue + 120)
                _greenValue = ComputeChannel(Sat1, Sat2, _hueValue)
                _blueValue = ComputeChannel(Sat1, Sat2, _hueValue - 120)
            End If
        End Sub

    End Class
End Class
End Namespace
