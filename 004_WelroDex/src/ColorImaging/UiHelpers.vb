' Holds shared WinForms helpers for colour work, drawing, design-time checks and reading private
' control state. DesaturateColor sends a colour through RgbToHsv, fixes the saturation, and
' converts back with HsvToRgb, which uses the Max and Min helpers. The two drawing methods draw an
' image through a colour remap table. The flag readers use reflected FieldInfo objects that are
' looked up once, when the module is first used. ControlHostDropDown hosts a single control as a
' fixed-size popup.
Imports System.ComponentModel

Namespace ColorImaging
Module UiHelpers
    Private Class RgbColor
        Public R As Double, G As Double, B As Double
    End Class

    Private Class HsvColor
        Public H As Double, S As Double, V As Double

        Public Sub New(ByVal hue As Double, ByVal saturation As Double, ByVal brightness As Double)
            Me.H = hue
            Me.S = saturation
            Me.V = brightness
        End Sub
    End Class

    ''' <summary>
    ''' Wraps one control in a ToolStripControlHost as the drop-down's only item. The size is locked
    ''' to the control's size by setting the minimum, maximum and current size to the same value,
    ''' with AutoSize off and all padding and margins zero.
    ''' </summary>
    Public Class ControlHostDropDown
        Inherits System.Windows.Forms.ToolStripDropDown

        Public Sub New(ByVal c As Control)
            Me.AutoSize = False
            Me.DoubleBuffered = True
            Me.ResizeRedraw = True
            Me.MinimumSize = c.Size
            Me.MaximumSize = c.Size
            Me.Size = c.Size
            c.Location = Point.Empty
            Dim host As New ToolStripControlHost(c)
            host.Margin = Padding.Empty
            host.Padding = Padding.Empty
            Me.Padding = Padding.Empty
            Me.Margin = Padding.Empty
            Me.Items.Add(host)
        End Sub

        ''' <summary>
        ''' Because this uses Shadows, a call made through a ToolStripDropDown reference runs the
        ''' base Close and skips the Items.Clear step.
        ''' </summary>
        Public Shadows Sub Close()
            Items.Clear()
            MyBase.Close()
        End Sub
    End Class

    ''' <summary>
    ''' These reflected handles for the non-public "state" fields are read by HasControlFlag and
    ''' HasMenuItemFlag.
    ''' </summary>
    Private ControlState As System.Reflection.FieldInfo = GetType(Control).GetField("state", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance)
    Private ToolStripMenuItemState As System.Reflection.FieldInfo = GetType(ToolStripItem).GetField("state", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance)

    ''' <summary>
    ''' Gray input, where all three channels are equal, is returned unchanged. Any other colour
    ''' keeps its hue, value and alpha, and its saturation is set to 0.5. Example: (255,0,0) gives
    ''' hue 0, V 255 and S 1. With S 0.5, chroma is 127.5 and m is 127.5. That converts to (255,
    ''' 127.5, 127.5), and CInt rounds the halves to even, giving (255,128,128).
    ''' </summary>
    Public Function DesaturateColor(ByVal c As Color) As Color
        If c.R = c.G AndAlso c.R = c.B Then Return c

        Dim hsv = RgbToHsv(New RgbColor With {.R = c.R, .G = c.G, .B = c.B})
        hsv.S = 0.5
        Dim result = HsvToRgb(hsv)
        Return Color.FromArgb(c.A, CInt(result.R), CInt(result.G), CInt(result.B))
    End Function

    ''' <summary>
    ''' Takes H in degrees and V on the same 0–255 scale as the input channels. Each 60-degree
    ''' sector picks which channel gets chroma c and which gets the intermediate x, and m is then
    ''' added to all three. A hue outside 0–360 matches no branch, so every channel becomes m, which
    ''' is gray.
    ''' </summary>
    Private Function HsvToRgb(ByVal hsv As HsvColor) As RgbColor
        Dim c = hsv.S * hsv.V
        Dim h = hsv.H / 60
        Dim x = c * (1 - System.Math.Abs((h Mod 2) - 1))
        Dim m = hsv.V - c
        Dim r As Double = 0
        Dim g As Double = 0
        Dim b As Double = 0

        If h >= 0 AndAlso h < 1 Then
            r = c
            g = x
            b = 0
        ElseIf h >= 1 AndAlso h < 2 Then
            r = x
            g = c
            b = 0
        ElseIf h >= 2 AndAlso h < 3 Then
            r = 0
            g = c
            b = x
        ElseIf h >= 3 AndAlso h < 4 Then
            r = 0
            g = x
            b = c
        ElseIf h >= 4 AndAlso h < 5 Then
            r = x
            g = 0
            b = c
        ElseIf h >= 5 AndAlso h <= 6 Then
            r = c
            g = 0
            b = x
        End If

        Return New RgbColor With {.R = r + m, .G = g + m, .B = b + m}
    End Function

    ''' <summary>
    ''' Works on raw 0–255 channel values, so V stays on that scale and is not normalised. Hue comes
    ''' out in degrees in [0,360), with negatives wrapped by adding 360. Saturation is chroma
    ''' divided by V and is left at 0 for gray, which avoids a division by zero when V is 0.
    ''' </summary>
    Private Function RgbToHsv(ByVal rgb As RgbColor) As HsvColor
        Dim r = rgb.R
        Dim g = rgb.G
        Dim b = rgb.B
        Dim v = Max(r, g, b)
        Dim c = Min(r, g, b)
        Dim m = v - c
        Dim h As Double
        If m = 0 Then
            h = 0
        ElseIf v = r Then
            h = (g - b) / m
        ElseIf v = g Then
            h = ((b - r) / m) + 2
        Else
            h = ((r - g) / m) + 4
        End If

        h *= 60
        If h < 0 Then
            h += 360
        End If

        Dim l As Double = v
        Dim s As Double = 0
        If m <> 0 Then
            s = m / l
        End If

        Return New HsvColor(h, s, l)
    End Function

    Private Function Max(ByVal d1 As Double, ByVal d2 As Double, ByVal d3 As Double) As Double
        If d1 > d2 Then
            Return System.Math.Max(d1, d3)
        Else
            Return System.Math.Max(d2, d3)
        End If
    End Function

    Private Function Min(ByVal d1 As Double, ByVal d2 As Double, ByVal d3 As Double) As Double
        If d1 < d2 Then
            Return System.Math.Min(d1, d3)
        Else
            Return System.Math.Min(d2, d3)
        End If
    End Function

    ''' <summary>
    ''' Tests bit value 2 of the private integer "state" field of the Control.
    ''' </summary>
    Public Function HasControlFlag(ByVal c As Control) As Boolean
        Return CBool(ControlState.GetValue(c) And 2)
    End Function

    ''' <summary>
    ''' Reads the ToolStripItem's private "state" field as a BitVector32 and tests bit value 2 of
    ''' its Data.
    ''' </summary>
    Public Function HasMenuItemFlag(ByVal c As ToolStripMenuItem) As Boolean
        Return (CType(ToolStripMenuItemState.GetValue(c), System.Collections.Specialized.BitVector32).Data And 2) <> 0
    End Function

    ''' <summary>
    ''' Only opaque black source pixels are redrawn in tin, and every other pixel is drawn as it is.
    ''' The whole image is scaled into rec.
    ''' </summary>
    Public Sub DrawImageWithReplacedColor(ByVal g As Graphics, ByVal img As Image, ByVal rec As Rectangle, ByVal tin As Color)
        Using ia As New System.Drawing.Imaging.ImageAttributes()
            Dim mapArray() As System.Drawing.Imaging.ColorMap
            Dim cm1 As System.Drawing.Imaging.ColorMap

            cm1 = New System.Drawing.Imaging.ColorMap
            cm1.OldColor = Color.FromArgb(255, 0, 0, 0)
            cm1.NewColor = tin
            mapArray = New System.Drawing.Imaging.ColorMap() {cm1}
            ia.SetRemapTable(mapArray, Drawing.Imaging.ColorAdjustType.Bitmap)
            g.DrawImage(img, rec, 0, 0, img.Width, img.Height, GraphicsUnit.Pixel, ia)
        End Using
    End Sub

    ''' <summary>
    ''' Opaque black maps to tin0 and opaque white maps to tin1, so a two-tone glyph can be
    ''' recoloured in one draw call.
    ''' </summary>
    Public Sub DrawImageWithColorPair(ByVal g As Graphics, ByVal img As Image, ByVal rec As Rectangle, ByVal tin0 As Color, ByVal tin1 As Color)
        Using ia As New System.Drawing.Imaging.ImageAttributes()
            Dim mapArray() As System.Drawing.Imaging.ColorMap
            Dim cm1 As System.Drawing.Imaging.ColorMap
            Dim cm2 As System.Drawing.Imaging.ColorMap

            cm1 = New System.Drawing.Imaging.ColorMap
            cm1.OldColor = Color.FromArgb(255, 0, 0, 0)
            cm1.NewColor = tin0
            cm2 = New System.Drawing.Imaging.ColorMap
            cm2.OldColor = Color.FromArgb(255, 255, 255, 255)
            cm2.NewColor = tin1
            mapArray = New System.Drawing.Imaging.ColorMap() {cm1, cm2}
            ia.SetRemapTable(mapArray, Drawing.Imaging.ColorAdjustType.Bitmap)
            g.DrawImage(img, rec, 0, 0, img.Width, img.Height, GraphicsUnit.Pixel, ia)
        End Using
    End Sub

    ''' <summary>
    ''' Reports design mode when the host process is named devenv, whatever the LicenseManager says.
    ''' Otherwise it falls back to LicenseManager.UsageMode.
    ''' </summary>
    Public Function IsRunningInDesigner(ByVal c As IComponent) As Boolean
        Dim isDevenv As Boolean = False
        Using p As Process = Process.GetCurrentProcess()
            isDevenv = p.ProcessName.ToLower().Trim() = "devenv"
        End Using

        Dim isDesignTime = System.ComponentModel.LicenseManager.UsageMode = System.ComponentModel.LicenseUsageMode.Designtime
        If isDevenv Then
            Return True
        End If

        Return isDesignTime
    End Function

    ''' <summary>
    ''' SetStyle is protected, so it is reached through reflection. This turns on optimized double
    ''' buffering with all painting done in WM_PAINT for a Panel that the caller does not subclass.
    ''' </summary>
    Public Sub EnableDoubleBuffering(ByVal p As Panel)
        GetType(Panel).InvokeMember("SetStyle", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.InvokeMethod, Nothing, p, New Object() {ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint, True})
    End Sub
End Module
End Namespace
