' Declares the enumerations for edge-resize directions, theme colours and display style, plus a
' helper that turns one hue position into a 0–255 colour channel byte.
Namespace WelroDex
Partial Public Class clsSkin2

    ''' <summary>
    ''' None is zero, so an unset value means no resizing; the other directions run clockwise from
    ''' Left.
    ''' </summary>
    Public Enum ResizeDirection
        None = 0
        Left = 1
        TopLeft = 2
        Top = 3
        TopRight = 4
        Right = 5
        BottomRight = 6
        Bottom = 7
        BottomLeft = 8
    End Enum

    Public Enum ethemeColors
        NoTheme = -1
        Teal = 0 'do not change the numbers as being int32 is important
        DarkPurple = 1
        SkyBlue = 2
        DarkGreen = 3
        Darken = 4
        DarkBlue = 5
        Grey = 6
        DarkGrey = 7
        LightGreen = 8
        LightBlue = 9
        LightRed = 10
        LightPurple = 11
    End Enum

    Public Enum eThemeDisplayStyle
        Metro = 0
        Material = 1
    End Enum

    Partial Public Class HlsColor

        ''' <summary>
        ''' Hue in degrees selects a point on a piecewise-linear ramp between the low level m1 and
        ''' the high level m2.
        ''' </summary>
        Private Function ComputeChannel(ByVal m1 As Double, ByVal m2 As Double, ByVal h As Double) As Byte
            ' The hue is shifted by at most one turn.
            If h < 0 Then
                h = h + 360
            ElseIf h > 360 Then
                h = h - 360
            End If

            ' For example, m1=0, m2=1 and h=30 give 0.5, and 127.5 rounds to 128 because
            ' Math.Round rounds halves to even.
            If h < 60 Then
                m1 = m1 + (m2 - m1) * h / 60
            ElseIf h < 180 Then
                m1 = m2
            ElseIf h < 240 Then
                ' Past 240 degrees the value stays at m1.
                m1 = m1 + (m2 - m1) * (240 - h) / 60
            End If

            Return Math.Round(m1 * 255)
        End Function

    End Class

End Class
End Namespace
