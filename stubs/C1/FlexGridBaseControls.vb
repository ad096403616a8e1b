' Stand-in for C1.Win.C1FlexGrid.Util.BaseControls of the grid library that the program compiles against:
' the scrolling control the grid is built on, with its outer border.
Namespace C1.Win.C1FlexGrid.Util.BaseControls

    Public Enum BorderStyleEnum
        None
        Fixed3D
        FixedSingle
        Light3D
        XpThemes
    End Enum

    Public Class ScrollableControl
        Inherits System.Windows.Forms.ScrollableControl

        Private _borderStyle As BorderStyleEnum = BorderStyleEnum.Fixed3D

        Public Property BorderStyle As BorderStyleEnum
            Get
                Return _borderStyle
            End Get
            Set(value As BorderStyleEnum)
                _borderStyle = value
                Invalidate()
            End Set
        End Property

        Protected Sub PaintBorder(g As Graphics)
            Dim r As New Rectangle(0, 0, ClientSize.Width - 1, ClientSize.Height - 1)
            Select Case _borderStyle
                Case BorderStyleEnum.None
                Case BorderStyleEnum.Fixed3D
                    ControlPaint.DrawBorder3D(g, ClientRectangle, Border3DStyle.Sunken)
                Case BorderStyleEnum.Light3D
                    ControlPaint.DrawBorder3D(g, ClientRectangle, Border3DStyle.SunkenOuter)
                Case Else
                    g.DrawRectangle(SystemPens.ControlDark, r)
            End Select
        End Sub
    End Class

End Namespace
